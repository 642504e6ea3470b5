' Runs the startup checks whose failure should stop the designer: license file verification,
' whether the designer config file's attributes can be changed, and whether a temporary file can
' be created, written and deleted. Each permission failure is rethrown as a plain Exception
' carrying guidance for the user.
Imports System
Imports System.IO
Imports GalvaVik.Designer
Imports GalvaVik.Designer.Licensing


Namespace DesignerUI.Main
Public Class SystemCheck

    Public Shared Sub RunExitOnFailChecks()
        Dim designerConfigPath As String
        Dim tempFileName As String

        ' Verify license file installed
        LicenseManager.VerifyLicenseFile()

        ' Make sure we can set file to normal
        designerConfigPath = CommonUtils.GetDesignerPath("", "Designer.config")
        ' A missing config file skips this check. Setting its attributes to Normal tests whether
        ' the account may modify it.
        If File.Exists(designerConfigPath) Then
            Try
                File.SetAttributes(designerConfigPath, FileAttributes.Normal)
            Catch ex As Exception
                ' Report error
                Dim message As String = "Insufficient privileges to run GalvaVik Designer.  If your Windows login account is not the same as the one used to install GalvaVik Designer, you may not have sufficient privileges.  Please make sure you are logged in as a user with read/write access to " & designerConfigPath & "."
                Throw New Exception(message)
            End Try
        End If

        ' Make sure we can create temp files
        Try
            ' The probe file is created in the user's temp folder, written and then removed.
            ' Failure at any step becomes the same temp-file privilege error, without the original
            ' exception attached.
            tempFileName = Path.GetTempFileName()
            CommonUtils.WriteTextFile(tempFileName, "Testing permissions", False)
            File.Delete(tempFileName)
        Catch ex As Exception
            ' Report error
            Dim message As String = "Unable to initialize GalvaVik Designer.  Insufficient privileges for creating temporary files.  If your Windows login account is not the same as the one used to install GalvaVik Designer, you may not have sufficient privileges.  Please make sure you are logged in as a user with write access to " & Path.GetTempPath() & "."
            Throw New Exception(message)
        End Try
    End Sub

    Public Shared Sub RunWarnOnFailChecks()
    End Sub

End Class
End Namespace
