' Converts absolute paths into relative ones, measured from folders that are derived from the
' binding wizard's current layout file.
Namespace DesignerUI
Public Class BinderUIUtils

    Public Shared Function ConvertFullPathToLayoutRelativePath(ByVal fullPath As String) As String
        Dim appWizard As BindingWizard = BindingWizard.Instance
        ' The base is the folder that holds the layout file, so a layout at
        ' "C:\Site\Pages\Home.xml" gives "C:\Site\Pages".
        Dim directoryName As String = New System.IO.FileInfo(appWizard.FullLayoutPath).Directory.FullName
        Return BaseClasses.Utils.FileUtils.GetRelativePathFromFullPath(directoryName, fullPath)
    End Function

    Public Shared Function ConvertFullPathToAppRelativePath(ByVal fullPath As String) As String
        Dim appWizard As BindingWizard = BindingWizard.Instance
        ' The base is the folder of the generated file that FileManager maps the layout to, which
        ' can differ from the layout's own folder.
        Dim genFile As String = GalvaVik.Designer.FileManager.GetGenFilePath(appWizard.FullLayoutPath)
        Dim dir As String = New System.IO.FileInfo(genFile).Directory.FullName
        Return BaseClasses.Utils.FileUtils.GetRelativePathFromFullPath(dir, fullPath)
    End Function
End Class
End Namespace
