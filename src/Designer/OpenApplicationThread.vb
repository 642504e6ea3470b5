' Opens an application from its directory on a worker thread and hands the outcome back to the
' main form. Process captures the open result and any exception. In Finally it always invokes
' EndOpenApplication with them and the stored UI flags, so the form is notified on success and
' failure alike.
Namespace Designer
Public Class OpenApplicationThread
    Inherits ProcessingThreadBase

    Private _ApplicationDirectory As String, _BackupDirectory As String, _
        _EnableMenus As Boolean, _OpenApplicationTab As Boolean, _
        _ClearAppWizard As Boolean, _UsedFolderSelectionDialog As Boolean

    Public Sub New(ByVal applicationDirectory As String, ByVal backupDirectory As String, _
            ByVal enableMenus As Boolean, ByVal openApplicationTab As Boolean, _
            ByVal clearAppWizard As Boolean, ByVal usedFolderSelectionDialog As Boolean)
        _ApplicationDirectory = applicationDirectory
        _BackupDirectory = backupDirectory
        _EnableMenus = enableMenus
        _OpenApplicationTab = openApplicationTab
        _ClearAppWizard = clearAppWizard
        _UsedFolderSelectionDialog = usedFolderSelectionDialog
    End Sub

    Protected Overrides Sub Process()
        ' Starts True and becomes False only when OpenApplicationByDirectory returns False or
        ' throws.
        Dim result As Boolean = True
        Dim ex As Exception = Nothing
        Try
            result = ApplicationFunctions.OpenApplicationByDirectory(_ApplicationDirectory, _BackupDirectory)
        Catch exp As Exception
            result = False
            ex = exp
        Finally
            ' Invoke marshals the call to the form's UI thread and blocks until EndOpenApplication
            ' returns.
            DesignerUI.Main.MainForm.Instance.Invoke( _
                New DesignerUI.Main.MainForm.EndOpenApplicationDelegate( _
                    AddressOf DesignerUI.Main.MainForm.Instance.EndOpenApplication), _
                    result, ex, _EnableMenus, _OpenApplicationTab, _ClearAppWizard, _UsedFolderSelectionDialog)
        End Try
    End Sub
End Class
End Namespace
