Option Explicit On

Namespace DesignerUI
Partial Class PageFolderSettingsControl
    Inherits PageCreationBaseStep

#Region "Constructors"

    Friend Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region


#Region "Class Methods"

    '   The purpose of this method is to return TRUE if there are no other files
    '   within the application folder with the specified name.
    '
    '   E.g. if they specify a page named "MyPage.aspx" this function will look
    '   within this folder, and recursively through its subfolders for an
    '   existing HTML file named "MyPage.html".
    '   If it doesn't find one it returns True, i.e. "it doesn't exist".
    Private Function DoesNotExistFileWithSameName(ByVal PageName As String) As Boolean
        ' Any failure, such as an unreadable folder, returns True, so the name is then treated as
        ' unused.
        Try

            ' fix the extension in the case where they specify "File1.aspx" which would create
            ' an html file named "File1.html".
            If PageName.EndsWith(".aspx") Then
                ' E.g. MyPage.aspx becomes MyPage.html, the name the file checks compare against.
                PageName = PageName.Replace(".aspx", ".html")

            ElseIf PageName.EndsWith(".ascx") Then
                PageName = PageName.Replace(".ascx", ".html")
            End If

            ' Top-level entries get the parent marker "root"; deeper entries get their folder's
            ' full path.
            Dim theDir As New IO.DirectoryInfo(GalvaVik.Designer.SharedUtils.GetApplicationDirectory())

            ' this will recursively call itself to search within subfolders as needed.
            ' this searches all files and does NOT strip out any filename extensions.
            Dim fileInfos() As IO.FileSystemInfo = theDir.GetFileSystemInfos()
            For Each fsInfo As IO.FileSystemInfo In fileInfos
                If TypeOf fsInfo Is IO.DirectoryInfo Then
                    ' Subfolders go through the directory overload so its attribute and name
                    ' filters apply at every level.
                    If Not DoesNotExistFileWithSameName(PageName, CType(fsInfo, IO.DirectoryInfo), "root") Then
                        Return False
                    End If
                Else
                    If Not DoesNotExistFileWithSameName(PageName, CType(fsInfo, IO.FileInfo), "root") Then
                        Return False
                    End If
                End If
            Next

            ' if we got to here, then we didnt find any files of the same name.
            Return True

        Catch ex As Exception
            Return True
        End Try
    End Function

    ''' <summary>
    ''' Returns False on the first matching file found below this folder; skipped folders count as
    ''' holding no match.
    ''' </summary>
    Private Function DoesNotExistFileWithSameName(ByVal PageName As String, ByVal dirInfo As IO.DirectoryInfo, ByVal parentDirStr As String) As Boolean
        If Not IsNothing(dirInfo) Then
            ' skip subfolders that are marked hidden/system/temporary by VSS and WebDAV.  If we didnt, then
            ' things would seem rather inconsistent anyway if they named the page the same as the name of a hidden/system
            ' folder.  E.g. if the App is hosting "_vti_cnf" and they create a page with that same name, then
            ' it is inconsistent, since the preview doesnt browse down there, nor get published, yet they want
            ' to a create page of the same name???
            Dim fileAttriibts As IO.FileAttributes = dirInfo.Attributes
            ' Any one of the four attributes is enough to skip the folder.
            If ((fileAttriibts And (IO.FileAttributes.Hidden Or IO.FileAttributes.System Or IO.FileAttributes.Temporary Or IO.FileAttributes.Offline)) <> 0) Then
                Return True
            End If

            ' skip the _vti_cnf folder.
            If BaseClasses.Utils.StringUtils.InvariantLCase(dirInfo.Name) = BaseClasses.Utils.StringUtils.InvariantLCase("_vti_cnf") Then
                Return True
            End If
        End If
        ' Only folders that IsReservedFolderName accepts are searched; any other folder returns
        ' True without being opened.
        If GalvaVik.Designer.DesignerUtilities.IsReservedFolderName(dirInfo.Name) Then
            Dim fsInfo As IO.FileSystemInfo
            ' this will recursively call itself to search within subfolders as needed.
            ' this searches all files and does NOT strip out any filename extensions.
            Dim fileInfos() As IO.FileSystemInfo = dirInfo.GetFileSystemInfos()
            For Each fsInfo In fileInfos
                If TypeOf fsInfo Is IO.DirectoryInfo Then
                    If Not DoesNotExistFileWithSameName(PageName, CType(fsInfo, IO.DirectoryInfo), dirInfo.FullName) Then
                        Return False
                    End If
                Else
                    If Not DoesNotExistFileWithSameName(PageName, CType(fsInfo, IO.FileInfo), dirInfo.FullName) Then
                        Return False
                    End If
                End If
            Next
        End If

        Return True
    End Function

    ''' <summary>
    ''' A match needs a .html extension and the same full name ignoring case, e.g. mypage.HTML
    ''' matches MyPage.html.
    ''' </summary>
    Private Function DoesNotExistFileWithSameName(ByVal PageName As String, ByVal fileInfo As IO.FileInfo, ByVal parentDirStr As String) As Boolean
        If Not IsNothing(fileInfo) Then
            ' skip all hidden/system/temporary/offline files marked by VSS and WebDAV
            Dim fileAttriibts As IO.FileAttributes = fileInfo.Attributes
            ' Files with any of these attributes never count as a match.
            If ((fileAttriibts And (IO.FileAttributes.Hidden Or IO.FileAttributes.System Or IO.FileAttributes.Temporary Or IO.FileAttributes.Offline)) <> 0) Then
                Return True
            End If
        End If

        ' then this is a file.  First look for same name html file.
        If fileInfo.Extension.ToLower(System.Globalization.CultureInfo.InvariantCulture) = ".html" AndAlso _
            BaseClasses.Utils.StringUtils.InvariantUCase(fileInfo.Name).Equals(BaseClasses.Utils.StringUtils.InvariantUCase(PageName)) Then

            ' then found a like named html file, so return FALSE to exit from recursive call(s), and return not-successful.
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Both radio buttons run one handler, so choosing either page type follows the same path.
    ''' </summary>
    Private Sub AscxRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AscxRadioButton.CheckedChanged
        AspxRadioField_CheckedChanged(sender, e)
    End Sub

#End Region

End Class
End Namespace
