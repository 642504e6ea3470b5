' Language page of the settings wizard. It keeps available and selected languages in ArrayLists,
' looks languages up by name, and finds list entries by their ListItem value. It marks language
' codes that read right to left, and turns Next on when the formatting or text direction changes.
' Most control events are wired in the constructor. Double-clicks on the two lists reuse the Add
' and Remove handlers.
Namespace DesignerUI
Partial Friend Class LanguageSettingsPage

    Friend _currentLanguage As GalvaVik.Designer.X.DesignerItem
    Friend _languages As ArrayList
    Friend Const DefaultSuffix As String = " (default)"
    Friend _languageItems As ArrayList
    Friend _isDirty As Boolean = False
    Friend _isLoaded As Boolean = False
    Friend _isSaved As Boolean = False
    Friend _defaultText As String = ""
    Friend _textDirectionKey As String = ""
    Friend _formattingKey As String = ""
    Friend _isLocked As Boolean = False
    Friend _lastFormatting As String
    Friend _isAutoSelect As Boolean = False
    Friend _pendingLanguages As ArrayList
    Friend _isLoading As Boolean
    Friend _isEditingExisting As Boolean = False

    ''' <summary>
    ''' isCreatingNewApp is stored inverted, as _isEditingExisting. editMode is applied separately
    ''' through IsEditMode.
    ''' </summary>
    Friend Sub New(ByVal editMode As Boolean, ByVal isCreatingNewApp As Boolean)
        MyBase.New()

        If (isCreatingNewApp) Then
            _isEditingExisting = False
        Else
            _isEditingExisting = True
        End If
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        _defaultText = ""
        ' These steps come after InitializeComponent because IsEditMode, the custom init and
        ' AddHandler all need the designer's controls to exist.
        IsEditMode = editMode
        AddAnyCustomInitCode()
        ' Key, selection and button events of the lists are attached here with AddHandler rather
        ' than with Handles clauses.
        AddHandler LanguagesListBox.KeyDown, AddressOf lbxLanguages_KeyDown
        AddHandler SelectedLanguagesListBox.SelectedIndexChanged, AddressOf lbxSelectedLanguages_SelectedIndexChanged
        AddHandler SelectedLanguagesListBox.KeyDown, AddressOf lbxSelectedLanguages_KeyDown
        AddHandler AddButton.Click, AddressOf btnAdd_Click
        AddHandler RemoveButton.Click, AddressOf btnRemove_Click
        AddHandler SetDefaultButton.Click, AddressOf btnSetDefault_Click
    End Sub

    Private Property SelectedList() As ArrayList
        Get
            Return _languages
        End Get
        Set(ByVal Value As ArrayList)
            _languages = Value
        End Set
    End Property

    Friend Property SelectionList() As System.Collections.ArrayList
        Get
            ' The list is created lazily on first read, so the getter never returns Nothing.
            ' Assigning Nothing only makes the next read create a fresh, empty list.
            If _languageItems Is Nothing Then
                _languageItems = New ArrayList
            End If
            Return _languageItems
        End Get
        Set(ByVal Value As System.Collections.ArrayList)
            _languageItems = Value
        End Set
    End Property

    Friend Property IsDirtyFromMacroRecording() As Boolean
        Get
            Return _isDirty
        End Get
        Set(ByVal Value As Boolean)
            _isDirty = Value
        End Set
    End Property

    ''' <summary>
    ''' Walks GetLanguages in order and returns the first item whose Name equals languageName. It
    ''' returns Nothing when no item matches or the list is empty.
    ''' </summary>
    Private Function FindLanguage(ByVal languageName As String) As GalvaVik.Designer.X.DesignerItem
        Dim items As ArrayList = GetLanguages()
        For Each item As GalvaVik.Designer.X.DesignerItem In items
            If languageName = item.Name Then
                Return item
            End If
        Next
        Return Nothing
    End Function

    Private Property GetSetIsNavigatingNext() As Boolean
        Get
            Return _isLoading
        End Get
        Set(ByVal Value As Boolean)
            _isLoading = Value
        End Set
    End Property

    Private Sub SetLanguage(ByVal lang As Management.CodeLanguage)

    End Sub

    Private Function findIndexOfItem(ByVal cb As Windows.Forms.ComboBox, _
            ByVal itemToFind As String) As Integer
        ' Input that is Nothing, empty or whitespace-only gives -1 without scanning the items.
        If itemToFind Is Nothing OrElse itemToFind.Trim() = "" Then
            Return -1
        End If
        Dim blFoundInList As Boolean = False
        Dim indexCount As Integer = 0

        ' Every entry is cast to a Web ListItem, so the combo's items must be ListItem objects or
        ' the loop throws. The index counts positions up to the first Value match. For example,
        ' with values a, b, c, searching for c returns 2.
        For Each item As Web.UI.WebControls.ListItem In cb.Items
            If (item.Value.Equals(itemToFind)) Then
                'Have found a match
                blFoundInList = True
                Exit For
            End If
            indexCount += 1
        Next
        If Not blFoundInList Then
            Return -1
        End If
        Return indexCount
    End Function

    Private Function findIndexOfItem(ByVal listBox As Windows.Forms.ListBox, _
            ByVal itemToFind As String, Optional ByVal ignoreSuffix As Boolean = False) As Integer
        If itemToFind Is Nothing OrElse itemToFind.Trim() = "" Then
            Return -1
        End If
        Dim blFoundInList As Boolean = False
        Dim indexCount As Integer = 0

        For Each item As Web.UI.WebControls.ListItem In listBox.Items
            Dim value As String = item.Value
            ' With ignoreSuffix, each value is cut at its first dot, but only when that dot is not
            ' at position 0. For example, "en.US" matches "en", while ".net" stays whole. The
            ' search term itself is never cut.
            If ignoreSuffix Then
                Dim dotIndex = value.IndexOf(".")
                If dotIndex > 0 Then
                    value = value.Substring(0, dotIndex)
                End If
            End If
            If (value.Equals(itemToFind)) Then
                'Have found a match
                blFoundInList = True
                Exit For
            End If
            indexCount += 1
        Next
        If Not blFoundInList Then
            Return -1
        End If
        Return indexCount
    End Function

    Protected Friend Overrides Sub OnCompleted(ByVal success As Boolean, ByVal errors As ArrayList)
        MyBase.OnCompleted(success, errors)
    End Sub

    ''' <summary>
    ''' Prefix test on the code. It returns True for codes starting with ar, di, fa, he, pa, sy or
    ''' ur. For example, "he-IL" gives True and "en-US" gives False. A code of Nothing throws a
    ''' NullReferenceException.
    ''' </summary>
    Private Function IsTextReadingDirectionSupported(ByVal textReadingDirectionCode As String) As Boolean

        If textReadingDirectionCode.StartsWith("ar") Then
            Return True
        ElseIf textReadingDirectionCode.StartsWith("di") Then
            Return True
        ElseIf textReadingDirectionCode.StartsWith("fa") Then
            Return True
        ElseIf textReadingDirectionCode.StartsWith("he") Then
            Return True
        ElseIf textReadingDirectionCode.StartsWith("pa") Then
            Return True
        ElseIf textReadingDirectionCode.StartsWith("sy") Then
            Return True
        ElseIf textReadingDirectionCode.StartsWith("ur") Then
            Return True
        End If
        Return False
    End Function

    Private Sub cbFormatting_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles FormattingComboBox.SelectedIndexChanged
        ' While _isLocked is set, formatting changes leave Next as it is. The two direction radios
        ' below enable Next in every case.
        If Not _isLocked Then
            IsNextEnabled = True
        End If
    End Sub

    Private Sub rbRightToLeft_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RightToLeftRadio.CheckedChanged
        IsNextEnabled = True
    End Sub

    Private Sub rbLeftToRight_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles LeftToRightRadio.CheckedChanged
        IsNextEnabled = True
    End Sub

    Private Sub btnVideo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles VideoButton.Click
        HelpLauncher.OpenVideos("Video:Internationalization")
    End Sub

    ''' <summary>
    ''' Double-clicking an available language acts like Add, and double-clicking a selected one acts
    ''' like Remove. In both cases the list box that was clicked is passed on as the sender.
    ''' </summary>
    Private Sub lbxLanguages_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles LanguagesListBox.DoubleClick
        btnAdd_Click(sender, e)
    End Sub

    Private Sub lbxSelectedLanguages_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles SelectedLanguagesListBox.DoubleClick
        btnRemove_Click(sender, e)
    End Sub

End Class
End Namespace
