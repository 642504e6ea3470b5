Imports BaseClasses.Utils
Imports System.IO

Namespace Designer

    Partial Friend Class DesignTemplateHelper

        ''' <summary>The attribute of a template file's first element naming its kind ("Page", "Show One Record" …).</summary>
        Friend Const TemplateTypeAttribute As String = "GEN:TYPE"
        ''' <summary>The attribute naming the template as the lists show it; the file name when absent.</summary>
        Friend Const TemplateDescriptionAttribute As String = "GEN:DESCRIPTION"

        Friend Const ApplicationPageFileName As String = "Page.html"
        Friend Const BlankPanelName As String = "Blank Panel"

#Region "Reading templates"

        ''' <summary>
        ''' Reads a template file: a PageTemplate when its kind is "Page", else a PanelTemplate of
        ''' its kind. Nothing when the file is missing or cannot be read.
        ''' </summary>
        Friend Shared Function ReadTemplate(ByVal templatePath As String) As ButtonActionCatalog
            If templatePath Is Nothing OrElse Not File.Exists(templatePath) Then Return Nothing

            Dim text As String
            Try
                text = File.ReadAllText(templatePath)
            Catch ex As IOException
                Return Nothing
            Catch ex As UnauthorizedAccessException
                Return Nothing
            End Try

            Dim upperText As String = StringUtils.InvariantUCase(text)
            Dim kind As String = GetTagName(text, upperText, 0, text.Length, TemplateTypeAttribute)
            Dim description As String = GetTagName(text, upperText, 0, text.Length, TemplateDescriptionAttribute)
            If description = "" Then description = Path.GetFileNameWithoutExtension(templatePath)

            Dim template As ButtonActionCatalog
            If IsPage(kind) Then
                template = New PageTemplate()
            Else
                Dim panel As New PanelTemplate()
                panel.PanelType = kind
                template = panel
            End If
            template.FilePath = templatePath
            template.Description = description
            Return template
        End Function

        ''' <summary>A page file of a known extension that names its kind.</summary>
        Friend Shared Function IsRecognizedTemplate(ByVal template As ButtonActionCatalog) As Boolean
            If template Is Nothing OrElse template.FilePath = "" Then Return False
            If Not IsPanelFile(template.FilePath, "") Then Return False
            If TypeOf template Is PageTemplate Then Return True
            Return TypeOf template Is PanelTemplate AndAlso CType(template, PanelTemplate).PanelType <> ""
        End Function

        ''' <summary>
        ''' The template in the file. The theme names the page style the file belongs to; the file
        ''' is read as it is.
        ''' </summary>
        Friend Shared Function GetTemplate(ByVal templateFilePath As String, ByVal theme As String) As ButtonActionCatalog
            Return ReadTemplate(templateFilePath)
        End Function

        ''' <summary>
        ''' Adds every recognized template under folderPath (sub-folders included) to templateList.
        ''' A missing folder adds nothing.
        ''' </summary>
        Friend Shared Sub LoadPageTemplates(ByVal theme As String, ByVal folderPath As String, ByVal templateList As ArrayList)
            If folderPath Is Nothing OrElse Not Directory.Exists(folderPath) Then Return

            For Each templateFile As String In Directory.GetFiles(folderPath, "*", SearchOption.AllDirectories)
                Dim extension As String = Path.GetExtension(templateFile)
                If extension = "" OrElse PageFileExtensions.IndexOf("[" & StringUtils.InvariantUCase(extension) & "]", StringComparison.InvariantCulture) < 0 Then Continue For
                Dim template As ButtonActionCatalog = GetTemplate(templateFile, theme)
                If IsRecognizedTemplate(template) Then templateList.Add(template)
            Next
        End Sub

        ''' <summary>Indexes the templates by description; the first of a description wins.</summary>
        Friend Shared Sub LoadTemplates(ByVal templates As ButtonActionCatalog(), ByVal templateList As SortedList)
            If templates Is Nothing Then Return
            For Each template As ButtonActionCatalog In templates
                If Not templateList.ContainsKey(template.Description) Then templateList.Add(template.Description, template)
            Next
        End Sub

        ''' <summary>The application directory, or the file fileName in it.</summary>
        Friend Shared Function GetDesignPath(ByVal applicationDirectory As String, ByVal fileName As String) As String
            If fileName Is Nothing OrElse fileName = "" Then Return applicationDirectory
            Return Path.Combine(applicationDirectory, fileName)
        End Function

        ''' <summary>
        ''' Indexes the blank page under BlankPageName: the one registered for the application
        ''' directory designPath when there is one, else the current theme's.
        ''' </summary>
        Friend Shared Sub AddBlankTemplate(ByVal designPath As String, ByVal templateList As SortedList)
            Dim blank As ButtonActionCatalog = Nothing
            Dim registered As ButtonActionCatalog() = CType(TemplatesByDirectory.Item(StringUtils.InvariantUCase(If(designPath, ""))), ButtonActionCatalog())
            If registered IsNot Nothing Then
                For Each template As ButtonActionCatalog In registered
                    If String.Equals(template.Description, BlankPageName, StringComparison.OrdinalIgnoreCase) Then blank = template
                Next
            End If
            If blank Is Nothing Then blank = GetBlankPageTemplate(CStr(AppInfoSettings.Current.GetOptionValue("Theme", Nothing)))

            templateList.Item(BlankPageName) = blank
        End Sub

#End Region

#Region "Blank templates"

        ''' <summary>The theme's page layout (Page.html): header, menu and footer around the page.</summary>
        Friend Shared Function GetBlankApplicationPageTemplate(ByVal theme As String) As ButtonActionCatalog
            Return LoadTemplate(theme, ApplicationPageFileName)
        End Function

        ''' <summary>The layout a page takes from its theme (the theme's Page.html).</summary>
        Friend Shared Function GetLayoutFromTheme(ByVal theme As String) As ButtonActionCatalog
            Return GetBlankApplicationPageTemplate(theme)
        End Function

        ''' <summary>The theme's empty page ("Blank Page.html").</summary>
        Friend Shared Function GetBlankPageTemplate(ByVal theme As String) As ButtonActionCatalog
            Return LoadTemplate(theme, BlankPageName & ".html")
        End Function

        ''' <summary>The theme's empty panel ("Blank Panel.html").</summary>
        Friend Shared Function GetBlankPanelTemplate(ByVal theme As String) As ButtonActionCatalog
            Return LoadTemplate(theme, BlankPanelName & ".html")
        End Function

        ''' <summary>Every page layout of the theme (the templates of kind "Page").</summary>
        Friend Shared Function GetBlankApplicationPageTemplates(ByVal theme As String) As ButtonActionCatalog()
            Dim pages As New ArrayList()
            For Each template As ButtonActionCatalog In GetThemeTemplates(theme)
                If TypeOf template Is PageTemplate Then pages.Add(template)
            Next
            Return CType(pages.ToArray(GetType(ButtonActionCatalog)), ButtonActionCatalog())
        End Function

        ''' <summary>The theme's blank templates: the blank page and the blank panels.</summary>
        Friend Shared Function GetBlankPageTemplates(ByVal theme As String) As ButtonActionCatalog()
            Dim blanks As New ArrayList()
            For Each template As ButtonActionCatalog In GetThemeTemplates(theme)
                If String.Equals(template.Description, BlankPageName, StringComparison.OrdinalIgnoreCase) _
                    OrElse (TypeOf template Is PanelTemplate AndAlso IsBlankPanel(CType(template, PanelTemplate).PanelType)) Then
                    blanks.Add(template)
                End If
            Next
            Return CType(blanks.ToArray(GetType(ButtonActionCatalog)), ButtonActionCatalog())
        End Function

        ''' <summary>
        ''' The templates a page for the table can start from: the blank ones, then, with a table,
        ''' the theme's record and table panels. A blank theme means the default one.
        ''' </summary>
        Friend Shared Function GetPageTemplates(ByVal table As GalvaVik.Designer.Schema.TableDefinition2, ByVal blankTemplates As ButtonActionCatalog(), ByVal theme As String) As ButtonActionCatalog()
            Dim templates As New ArrayList()
            If blankTemplates IsNot Nothing Then templates.AddRange(blankTemplates)

            If table IsNot Nothing Then
                If theme Is Nothing OrElse theme.Trim() = "" Then theme = SharedUtils.GetDefaultThemeName()
                For Each template As ButtonActionCatalog In GetThemeTemplates(theme)
                    If TypeOf template Is PanelTemplate AndAlso CType(template, PanelTemplate).AreFieldsSupported Then templates.Add(template)
                Next
            End If
            Return CType(templates.ToArray(GetType(ButtonActionCatalog)), ButtonActionCatalog())
        End Function

#End Region

    End Class

End Namespace
