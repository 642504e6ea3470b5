' Provides shared helpers for page files: one finds the folder that holds pages, and the other
' checks whether a path is usable for a new file. Counter and Placeholder are shared fields that
' start at 0 and an empty string.
Imports System.IO
Imports GalvaVik.Designer

Namespace DesignerUI
    Friend Class PagePathHelper

        Friend Shared Counter As Integer = 0
        Friend Shared Placeholder As String = ""

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Returns the first subfolder, in the order GetDirectories gives, that DesignerContext
        ''' treats as neither standard nor reserved. If the path is missing or no such folder
        ''' exists, it falls back to the application directory plus "\Pages".
        ''' </summary>
        Private Shared Function GetPagesDirectory(ByVal path As String) As String
            If Directory.Exists(path) Then
                Dim folder As String
                Dim folders As String() = Directory.GetDirectories(path)
                For Each folder In folders
                    If Not DesignerContext.IsStandardFolder(folder, True) AndAlso Not DesignerContext.IsReservedFolder(folder, True) Then
                        Return folder
                    End If
                Next
            End If
            Return SharedUtils.GetApplicationDirectory() & "\Pages"
        End Function

        ''' <summary>
        ''' Nothing is invalid and an empty string is valid. "C:\Site\a.aspx" is checked against
        ''' "C:\Site", while a name with no backslash is rejected.
        ''' </summary>
        Private Shared Function IsValidNewFilePath(ByVal filePath As String) As Boolean
            If IsNothing(filePath) Then
                Return False
            End If
            If filePath = "" Then
                Return True
            End If
            Dim lastSeparator As Integer = filePath.LastIndexOf("\")
            If lastSeparator < 0 Then
                Return False
            End If
            Dim directoryPath As String = filePath.Substring(0, lastSeparator)
            If Not DirectoryValidator.IsValidDirectory(directoryPath) Then
                Return False
            End If
            If File.Exists(filePath) Then
                ' This check shows a message box as a side effect of validation before returning
                ' False.
                MessageBox.Show("The file you selected already exists.  TODO: ask if they want to overwrite and handle the decision...", "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If
            Return True
        End Function

    End Class
End Namespace
