Imports System.IO
Imports GalvaVik.Designer.ComponentDefinitions

Namespace Designer

    ''' <summary>
    ''' The theme's shared button and pagination controls, put into an application: their markup
    ''' is copied from the theme and each gets its component definition.
    ''' </summary>
    Partial Friend Class ButtonLabelBuilder

        ''' <summary>
        ''' Copies the theme's Pagination.html over the application's, and its Pagination.xml
        ''' definition beside it when the theme has one. A theme without Pagination.html copies
        ''' nothing.
        ''' </summary>
        Friend Shared Sub CopyPaginationTemplate(ByVal sourceHtmlPath As String, ByVal targetHtmlPath As String)
            If Not File.Exists(sourceHtmlPath) Then Return
            CopyOver(sourceHtmlPath, targetHtmlPath)
            Dim sourceXmlPath As String = Path.ChangeExtension(sourceHtmlPath, ".xml")
            If File.Exists(sourceXmlPath) Then CopyOver(sourceXmlPath, Path.ChangeExtension(targetHtmlPath, ".xml"))
        End Sub

        ''' <summary>
        ''' A new component definition for a shared control: its name, the class shown for it, its
        ''' layout file (relative to the application), the folder it is generated into, its type
        ''' and description.
        ''' </summary>
        Friend Shared Function CreateButtonDefinition(ByVal controlName As String, ByVal className As String, ByVal layoutPath As String, ByVal folderName As String, ByVal controlType As String, ByVal description As String) As ComponentDefinition
            Dim definition As New ComponentDefinition()
            definition.CreateOrUpdateSelfAttribute("GenerateDirectory", folderName)
            definition.CreateOrUpdateSelfAttribute("Name", controlName)
            definition.CreateOrUpdateSelfAttribute("DisplayName", className)
            definition.CreateOrUpdateSelfAttribute("Layout", layoutPath)
            definition.CreateOrUpdateSelfAttribute("Type", controlType)
            definition.CreateOrUpdateSelfAttribute("Description", description)
            Return definition
        End Function

        Private Shared Sub CopyOver(ByVal source As String, ByVal target As String)
            Directory.CreateDirectory(Path.GetDirectoryName(target))
            If File.Exists(target) Then File.SetAttributes(target, FileAttributes.Normal)
            File.Copy(source, target, True)
        End Sub

    End Class

End Namespace
