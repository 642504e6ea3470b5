' Runs or previews the page shown in the enclosing editor and opens the code customization
' tutorial. Clicking run first asks the PageEditorControl two parents up to write pending
' code-behind edits. It then builds a URL from the current page item's Tag and hands it to
' RegenerationManager. The "Run" caption takes a project reopen, and any other caption a preview
' build. The wait cursor is saved and restored around these calls, either locally or through
' BeginWaitCursor and EndWaitCursor, which share PreviousCursor.
Imports GalvaVik.Designer

Namespace DesignerUI
Partial Friend Class PageToolbarControl
    Inherits System.Windows.Forms.UserControl

    Friend TutorialAvailableStore As Boolean
    Friend DocumentationAvailableStore As Boolean
    Friend CurrentPageItem As TypedTreeNode
    Friend SelectedItemStore As TypedTreeNode
    Friend IsToolbarVisible As Boolean
    Friend TutorialUrl As String
    Friend DocumentationUrl As String
    Friend CcwUrl As String
    Friend PreviousCursor As System.Windows.Forms.Cursor
    ''' <summary>
    ''' Shared by every toolbar instance and exposed only for reading through IsPreviewLocked.
    ''' </summary>
    Friend Shared PreviewLockedState As Boolean = False

    Friend Property HasTutorial() As Boolean
        Get
            Return TutorialAvailableStore
        End Get
        Set(ByVal value As Boolean)
            TutorialAvailableStore = value
        End Set
    End Property

    Friend Property HasDocumentation() As Boolean
        Get
            Return DocumentationAvailableStore
        End Get
        Set(ByVal value As Boolean)
            DocumentationAvailableStore = value
        End Set
    End Property

    Friend Property SelectedItem() As TypedTreeNode
        Get
            Return SelectedItemStore
        End Get
        Set(ByVal value As TypedTreeNode)
            SelectedItemStore = value
        End Set
    End Property

    Friend Shared ReadOnly Property IsPreviewLocked() As Boolean
        Get
            Return PreviewLockedState
        End Get
    End Property

    Private Sub HandleRunClick(ByVal sender As Object, ByVal e As EventArgs)
        ' Code-behind edits are written before the URL is built, so the launched page uses the
        ' current editor text; SynchronizeView(False) writes only if the page is not read-only.
        If TypeOf Me.Parent.Parent Is PageEditorControl Then
            CType(Me.Parent.Parent, PageEditorControl).SynchronizeView(False)
        End If
        Dim clickedButton As System.Windows.Forms.Button
        Dim pagePath, pageUrl As String
        Dim isPreview As Boolean = True
        clickedButton = CType(sender, System.Windows.Forms.Button)
        ' The button caption picks the action, so a button captioned anything other than "Run"
        ' leads to the preview path.
        If clickedButton.Text = "Run" Then
            isPreview = False
        End If
        pagePath = CStr(CurrentPageItem.Tag)
        pageUrl = DesignerContext.BuildPageUrl(pagePath, False)
        ' A missing or empty URL skips both actions with no message and leaves the cursor
        ' untouched.
        If Not IsNothing(pageUrl) AndAlso pageUrl.Length > 0 Then
            Dim savedCursor As System.Windows.Forms.Cursor = System.Windows.Forms.Cursor.Current
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            If isPreview Then
                RegenerationManager.OpenOrCreateProject(True, False, False, True, pageUrl, DesignerSettings.Current.UsePreCompilation, Nothing, Nothing, Nothing, False, True)
            Else
                RegenerationManager.ReopenProject(True, pageUrl)
            End If
            System.Windows.Forms.Cursor.Current = savedCursor
        End If
    End Sub

    ''' <summary>
    ''' Must be paired with EndWaitCursor; two calls in a row overwrite PreviousCursor with the wait
    ''' cursor, so the later restore keeps the wait cursor.
    ''' </summary>
    Private Sub BeginWaitCursor()
        PreviousCursor = System.Windows.Forms.Cursor.Current
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
    End Sub

    Private Sub EndWaitCursor()
        System.Windows.Forms.Cursor.Current = PreviousCursor
    End Sub

    Private Sub IgnoreEvent(ByVal sender As Object, ByVal e As EventArgs)
    End Sub

    Private Sub HandleTutorialClick(ByVal sender As Object, ByVal e As EventArgs) Handles TutorialButtonControl.Click
        ' Any exception from opening the tutorial is discarded, and Finally restores the saved
        ' cursor whether the call succeeds or fails.
        Try
            Me.BeginWaitCursor()
            HelpLauncher.OpenCodeCustomizationTutorial()
        Catch ex As Exception
        Finally
            Me.EndWaitCursor()
        End Try
    End Sub

End Class
End Namespace
