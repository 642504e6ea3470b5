' Both entries open the application wizard in edit mode at "Step3" and differ only in the final
' True or False argument to StartAppWizard.
Option Strict On
Option Explicit On 


Namespace DesignerUI
Public Class ProjectMenuHandler

    Shared Sub NewDatabaseConnection()
        Dim frmMain As Main.MainForm = Main.MainForm.Instance

        frmMain.StartAppWizard(False, AppWizard.EditMode.EditAppliction, "Step3", True)
    End Sub

    Shared Sub ChangeDatabaseConnection()
        Dim frmMain As Main.MainForm = Main.MainForm.Instance

        frmMain.StartAppWizard(False, AppWizard.EditMode.EditAppliction, "Step3", False)
    End Sub

End Class
End Namespace
