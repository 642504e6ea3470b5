' Builds the HTML editor. Both constructors reset pending helper state and set the current and
' previous step to "FieldAndPanelStep" before loading. One opens the file through ReactivateFile
' with the given preview control; the other goes through LoadIntoBrowser and LoadSource. Both then
' store the rendered tree through UpdateAspxCodeFile.
Namespace DesignerUI.Editing

Partial Class HtmlEditor

    Friend Sub New(ByVal fullFilePath As String, ByRef previewControl As HtmlPreviewControl, ByVal editable As Boolean, Optional ByVal selectable As Boolean = True, Optional ByVal highlightMenu As Boolean = True)
        PreviewHelpers.ResetPendingState()
        CurrentStep = "FieldAndPanelStep"
        PreviousStep = "FieldAndPanelStep"
        Me.ReactivateFile(fullFilePath, previewControl, editable, selectable, highlightMenu, True, False)
        Me.UpdateAspxCodeFile()
        SkipSave = False
    End Sub

    Friend Sub New(ByVal fullFilePath As String, ByVal browserControl As AxSHDocVw.AxWebBrowser)
        PreviewHelpers.ResetPendingState()
        CurrentStep = "FieldAndPanelStep"
        PreviousStep = "FieldAndPanelStep"
        Me.LoadIntoBrowser(fullFilePath, browserControl)
        Me.LoadSource(SourceHtml)
        Me.UpdateAspxCodeFile()
        SkipSave = False
    End Sub

End Class
End Namespace
