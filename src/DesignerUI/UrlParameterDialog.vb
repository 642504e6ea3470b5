' Edits a subject with inserted {…} expressions, a choice between typed content and a content page
' URL picked by browsing, and a list of "name=value" URL parameters. The constructor builds the
' controls and then attaches each button's handler. The parameter handlers add, replace and remove
' at the same index in ParameterList and ParameterListBox, so the two must start with the same
' entries in the same order. Helper functions split text on "&", decide from a {token} whether a
' value is URL-encoded, check integer text and check that a file exists.
Namespace DesignerUI
Partial Friend Class UrlParameterDialog

    Friend Sub New()
        MyBase.New()
        InitializeComponent()
        ' Handlers are attached only after InitializeComponent, because the controls they refer to
        ' are created there.
        AddHandler BrowseButton.Click, AddressOf BrowseButton_Click
        AddHandler ContentRadio.CheckedChanged, AddressOf ContentRadio_CheckedChanged
        AddHandler AddParameterButton.Click, AddressOf AddParameterButton_Click
        AddHandler EditParameterButton.Click, AddressOf EditParameterButton_Click
        AddHandler DeleteParameterButton.Click, AddressOf DeleteParameterButton_Click
        AddHandler AddSubjectExpressionButton.Click, AddressOf AddSubjectExpressionButton_Click
        AddHandler AddExpressionToContentButton.Click, AddressOf AddExpressionToContentButton_Click
    End Sub

#Region "VARIABLES"
    ''' <summary>
    ''' Starts as an empty list, so Add works without a caller assigning one. A list assigned
    ''' through RedirectURLParams must match the list box's items index for index.
    ''' </summary>
    Friend ParameterList As New System.Collections.ArrayList()

    Friend Property RedirectURLParams() As System.Collections.ArrayList
        Get
            Return ParameterList
        End Get
        Set(ByVal Value As System.Collections.ArrayList)
            ParameterList = Value
        End Set
    End Property

#End Region

#Region "EVENTS"

    Private Sub btnHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RedirectHelpPictureBox.Click
        Dim helpPath As System.String
        helpPath = "URLParameterProperties"
        HelpLauncher.ShowHelpTopic(Me, helpPath)
    End Sub

    ''' <summary>
    ''' Double-clicking reuses the edit handler, including its check that an entry is selected.
    ''' </summary>
    Private Sub ParameterListBox_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ParameterListBox.DoubleClick
        EditParameterButton_Click(eventSender, eventArgs)
    End Sub

#End Region

#Region "FUNCTIONS"

    ''' <summary>
    ''' Returns the "&amp;"-separated pieces, for example "to=x&amp;cc=y" gives {"to=x", "cc=y"}.
    ''' With no "&amp;", or a first "&amp;" at position 0, the text comes back as a one-element
    ''' array. Nothing returns Nothing.
    ''' </summary>
    Private Function GetEmailBodyParameters(ByVal textvalues As String) As String()

        If Not IsNothing(textvalues) Then
            If textvalues.IndexOf("&") > 0 Then
                Dim delimStr As String = "&"
                Dim delimiter() As Char = delimStr.ToCharArray()
                Return textvalues.Split(delimiter)
            Else
                Dim temparray() As String
                ReDim temparray(0)
                temparray(0) = textvalues
                Return temparray
            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Applies the same rule as the redirect dialog's ShouldUrlEncode, except that with no ":"
    ''' after the "{" a token is cut only when a "}" comes after the "{". Nothing or an empty string
    ''' reaches no Return and yields False, the Boolean default.
    ''' </summary>
    Friend Function ShouldUrlEncode(ByVal TextValue As String) As Boolean

        Dim strToken As String = ""
        If Not IsNothing(TextValue) Then
            If Not TextValue = "" Then
                If TextValue.IndexOf("NoUrlEncode") >= 0 Then
                    ' For "x{NoUrlEncode}", the marker sits at 2 and "{" at 1, so 2 - 1 - 1 = 0
                    ' and the value is not encoded. The marker anywhere else forces encoding.
                    If TextValue.IndexOf("NoUrlEncode") - TextValue.IndexOf("{") - 1 = 0 Then
                        Return False
                    End If

                    Return True
                End If

                ' The token runs from the first "{" to the next ":", or to "}" when there is no
                ' ":" after the "{". For example, "{FV:Name}" gives "FV".
                If TextValue.IndexOf(":", TextValue.IndexOf("{") + 1) > 0 Then
                    strToken = TextValue.Substring(TextValue.IndexOf("{") + 1, TextValue.IndexOf(":", TextValue.IndexOf("{") + 1) - TextValue.IndexOf("{") - 1)
                ElseIf TextValue.IndexOf("}") > TextValue.IndexOf("{") Then
                    strToken = TextValue.Substring(TextValue.IndexOf("{") + 1, TextValue.IndexOf("}") - TextValue.IndexOf("{") - 1)
                End If

                strToken = BaseClasses.Utils.StringUtils.InvariantUCase(strToken)

                ' Tokens are compared after invariant upper-casing, so "{pk}" is treated like
                ' "{PK}" and returns False.
                If strToken.Equals("FK") = False AndAlso strToken.Equals("FV") = False AndAlso strToken.Equals("FDV") = False Then
                    If strToken.Equals("FVS") = False AndAlso strToken.Equals("DK") = False AndAlso strToken.Equals("PAGE") = False Then
                        If strToken.Equals("PAGECOUNT") = False AndAlso strToken.Equals("TNAME") = False AndAlso strToken.Equals("PK") = False Then
                            If strToken.Equals("ID") = False Then
                                Return True
                            End If
                        End If
                    End If
                End If
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Accepts digits with an optional leading "+" or "-", and only values from -32768 to 32767,
    ''' the 16-bit Short range. For example, "-120" has 4 accepted characters out of 4 and Val gives
    ''' -120, so True. "40000" passes the character scan but fails the range check, and "12a" stops
    ''' at "a" with False.
    ''' </summary>
    Private Function isnumeric(ByVal stNumber As String) As Boolean
        Dim numCheck As Byte
        Dim numCharac As Byte = 0
        Dim isNums As Boolean

        For numCheck = 1 To Len(stNumber)
            Dim currChar As Integer = Asc(Mid(stNumber, numCheck, 1))

            If (currChar > 47 And currChar < 58) Then
                'number is 0-9
                numCharac = numCharac + 1
            ElseIf numCheck = 1 Then
                'special chars + and - are allowed only as first char.
                If currChar = 43 Or currChar = 45 Then
                    numCharac = numCharac + 1
                Else
                    isNums = False
                    Exit For
                End If
            Else
                isNums = False
                Exit For
            End If
        Next numCheck

        ' The range is checked only when every character was accepted; an early exit leaves isNums
        ' False.
        If numCharac = Len(stNumber) Then
            If Val(stNumber) > 32767 Or Val(stNumber) < -32768 Then
                isNums = False
            Else
                isNums = True
            End If
        End If
        Return isNums
    End Function

    '------------------------------------------------------------------------------------------------------------------------------
    '	This function checks if a file with the path "stfileName" exists.
    '	If the file exists, return TRUE, else returns FALSE
    '------------------------------------------------------------------------------------------------------------------------------
    Private Function FileValid(ByVal stfileName As String, ByRef newfileName As String) As Boolean
        newfileName = ""
        If Not IsNothing(stfileName) AndAlso System.IO.File.Exists(stfileName) Then
            Return True
        End If

        Return False
    End Function

#End Region

#Region "PARAMETER HANDLERS"

    ''' <summary>Takes the chosen page, when it exists, as the content URL.</summary>
    Private Sub BrowseButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim newFileName As String = ""
        ' AndAlso skips the existence check when the dialog is cancelled. A confirmed path to a
        ' file that doesn't exist leaves the URL box unchanged.
        If AspxPageDialog.ShowDialog(Me) = DialogResult.OK AndAlso FileValid(AspxPageDialog.FileName, newFileName) Then
            ContentUrlTextBox.Text = AspxPageDialog.FileName
        End If
    End Sub

    ''' <summary>Typed content and a content URL exclude each other.</summary>
    Private Sub ContentRadio_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' Both pairs are set from the same Checked value, so only one of the two content routes is
        ' enabled at a time.
        ContentTextBox.Enabled = ContentRadio.Checked
        AddExpressionToContentButton.Enabled = ContentRadio.Checked
        ContentUrlTextBox.Enabled = Not ContentRadio.Checked
        BrowseButton.Enabled = Not ContentRadio.Checked
    End Sub

    ''' <summary>Adds a "name=value" parameter to the list and the list box.</summary>
    Private Sub AddParameterButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim parameter As String = InputBox("Parameter (name=value):", "Add Parameter")
        ' InputBox returns an empty string on Cancel, so Cancel and whitespace-only input add
        ' nothing.
        If parameter.Trim() = "" Then Return
        ' Appending to the end of both keeps list and list box indices aligned.
        ParameterList.Add(parameter)
        ParameterListBox.Items.Add(parameter)
    End Sub

    ''' <summary>Edits the selected parameter in place; nothing selected does nothing.</summary>
    Private Sub EditParameterButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim index As Integer = ParameterListBox.SelectedIndex
        If index < 0 Then Return
        Dim parameter As String = InputBox("Parameter (name=value):", "Edit Parameter", CStr(ParameterListBox.Items(index)))
        If parameter.Trim() = "" Then Return
        ' The same index is replaced in both places, so the list and the list box stay aligned.
        ParameterList(index) = parameter
        ParameterListBox.Items(index) = parameter
    End Sub

    Private Sub DeleteParameterButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim index As Integer = ParameterListBox.SelectedIndex
        If index < 0 Then Return
        ' Removing the same index from both keeps later entries aligned, since each one shifts
        ' down by one in both.
        ParameterList.RemoveAt(index)
        ParameterListBox.Items.RemoveAt(index)
    End Sub

    ''' <summary>Inserts an expression such as {FV:Name} at the subject's caret.</summary>
    Private Sub AddSubjectExpressionButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim expression As String = InputBox("Expression (for example {FV:Name}):", "Add Expression")
        ' SelectedText replaces any selected text, or inserts at the caret when nothing is
        ' selected. An empty result, as from Cancel, leaves the subject unchanged.
        If expression <> "" Then SubjectTextBox.SelectedText = expression
    End Sub

    Private Sub AddExpressionToContentButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim expression As String = InputBox("Expression (for example {FV:Name}):", "Add Expression")
        ' ContentRadio_CheckedChanged enables this button only while typed content is chosen, so
        ' expressions go into the content text and not into the URL box.
        If expression <> "" Then ContentTextBox.SelectedText = expression
    End Sub

#End Region

End Class
End Namespace
