' Lets the user choose an application folder to open, either through a folder browser or from a
' recent-applications menu entry. The browser starts in the current application directory when one
' is set, otherwise in the saved default. On success it saves the parent of the chosen folder as
' the next default. The menu handler strips the entry's access-key prefix and passes the remaining
' path to OpenApplication.
Option Strict On

Imports System
Imports System.Windows.Forms
Imports System.Drawing.Graphics
Imports System.Drawing.Drawing2D
Imports System.ComponentModel
Imports System.Collections.CollectionBase
Imports GalvaVik.Designer

Namespace DesignerUI
Partial Friend Class ApplicationFolderHelper
    Friend Shared _folderDialogActive As Boolean = False
    ''' <summary>
    ''' Returns the chosen folder path, or Nothing when the user cancels or the dialog throws;
    ''' errors are shown in a message box rather than propagated.
    ''' </summary>
    Private Shared Function SelectApplicationFolder() As String
        Dim dialog As FolderBrowserDialog
        Dim defaultDirectory As String = DesignerSettings.Current.Defaultdirectory
        dialog = New FolderBrowserDialog
        dialog.RootFolder = Environment.SpecialFolder.MyComputer
        dialog.ShowNewFolderButton = False
        ' A non-empty application directory takes precedence over the saved default as the
        ' starting folder.
        If SharedUtils.GetApplicationDirectory <> "" Then
            defaultDirectory = SharedUtils.GetApplicationDirectory
        End If
        dialog.SelectedPath = defaultDirectory
        dialog.Description = "Select the location of the application to open."
        Try
            If dialog.ShowDialog = DialogResult.OK Then
                Dim parentPath As String = dialog.SelectedPath
                ' For example, C:\Apps\Shop has its last backslash at index 7, so C:\Apps is
                ' saved; a path with no backslash after the first character leaves the default
                ' unchanged.
                Dim separatorIndex As Integer = parentPath.LastIndexOf("\")
                If separatorIndex >= 1 Then
                    parentPath = parentPath.Substring(0, separatorIndex)
                    DesignerSettings.Current.Defaultdirectory = parentPath
                End If
                Return dialog.SelectedPath
            Else
                Return Nothing
            End If
        Catch e As Exception
            MessageBox.Show("The following error occurred when trying to bring up the folder selection dialog: " & e.Message, "Error selecting folder", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return Nothing

        End Try
    End Function
    Friend Shared ReadOnly Property FolderDialogActive() As Boolean
        Get
            Return _folderDialogActive
        End Get
    End Property
    Private Shared Sub RecentApplicationMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not CanOpenApplication() Then
            Return
        End If
        Dim datFileName As String = CType(CType(sender, Genghis.Windows.Forms.CoolMenuItem), MenuItem).Text
        If Not IsNothing(datFileName) Then
            ' Menu text may start with an access-key prefix; with mnemonic 1 and text "&1
            ' C:\Apps\Shop", the three-character prefix "&1 " is removed, leaving C:\Apps\Shop.
            Dim mnemonicPrefix As String = "&" & CType(CType(sender, Genghis.Windows.Forms.CoolMenuItem), MenuItem).Mnemonic & " "
            Dim applicationPath As String
            If datFileName.StartsWith(mnemonicPrefix) Then
                applicationPath = datFileName.Substring(mnemonicPrefix.Length)
            Else
                applicationPath = datFileName
            End If
            OpenApplication(applicationPath, False)
        End If
    End Sub
End Class
End Namespace
