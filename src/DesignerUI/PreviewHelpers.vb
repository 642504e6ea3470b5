' Supports design-time previews of generated pages with markup constants, shared preview state and
' string routines that rewrite ASP.NET markup into plain HTML. Text helpers convert newlines,
' replace the last match, and replace or remove tag text in a ByRef string the caller passes in.
' Lookup helpers fetch a component definition, compositor, column or thumbnail path and turn
' failures into empty results. ReportPreviewException logs an error, may show dialogs, and returns
' red HTML to embed in a preview. The shared fields carry state between calls, and
' ResetPendingState and ClearPendingDocument clear the pending page values.
Imports System.Globalization
Imports System.IO
Imports System.Text.RegularExpressions
Imports GalvaVik.Designer
Imports GalvaVik.Designer.ComponentDefinitions

Namespace DesignerUI
Friend Class PreviewHelpers

    ''' <summary>
    ''' Each attribute constant begins and ends with a space, so it can be concatenated into an
    ''' opening tag without extra separators.
    ''' </summary>
    Friend Const HoverCursorAttribute As String = " onmouseover=""this.style.cursor=window.ISDMouseCursor;return false;"" "
    Friend Const BlankMarkupA As String = ""
    Friend Const UnselectableAttribute As String = " unselectable=""on"" "
    Friend Const LineHeightStyle As String = " style=""line-height:140%;"" "
    Friend Const BlankMarkupB As String = ""
    Friend Const BlankMarkupC As String = ""
    Friend Const RedFontOpenTag As String = "<font color=""red"">"
    Friend Const FontCloseTag As String = "</font>"
    Friend Const FormatFvcValueName As String = "BaseClasses.Utils.MiscUtils.FormatFvcValue"
    Friend Const ShortDateExpression As String = "DateTime.Now.ToShortDateString()"
    Friend Const DateTimeExpression As String = "DateTime.Now.ToString()"
    Friend Const QueryStringExpression As String = "Request.QueryString"
    ''' <summary>
    ''' Closes a quoted string argument and then the enclosing server code block.
    ''' </summary>
    Friend Const CodeBlockEnd As String = """) %>"
    Friend Const UserIdCallPrefix As String = "SystemUtils.GetUserID("

    Friend Shared PreviewDepth As Integer = 0
    Friend Shared RootPath As String = ""
    Friend Shared ProjectPath As String = ""
    Friend Shared TempFolderPath As String = ""
    Friend Shared IsPreviewEnabled As Boolean = True
    Friend Shared OutputDirectory As String = ""
    Friend Shared PendingSession As GalvaVik.Designer.Schema.TableDefinition2 = Nothing
    Friend Shared PendingDocument As GalvaVik.Designer.Schema.ColumnDefinition = Nothing
    Friend Shared PendingPagePath As String = ""
    Friend Shared PendingPageName As String = ""
    ''' <summary>
    ''' Set by ReportPreviewException when an out-of-memory message is seen; nothing in this class
    ''' clears it.
    ''' </summary>
    Friend Shared IsOutOfMemory As Boolean = False
    Friend Shared IsPreviewing As Boolean = False
    Friend Shared IsReady As Boolean = True
    Friend Shared CachedHtmlPath As String = ""
    Friend Shared CachedUrl As String = ""
    Friend Shared LastErrorMessage As String = ""
    Friend Shared LastPageName As String = ""
    Friend Shared IsSaving As Boolean = False
    Friend Shared CurrentProject As GalvaVik.DesignerUI.Editing.HtmlEditor = Nothing

    ''' <summary>
    ''' The path and each marker are upper-cased with the invariant culture, so case is ignored; a
    ''' marker needs its backslash and dot, so "C:\App\baseapplicationpage.vb" matches while
    ''' "C:\App\MyBaseApplicationPage.vb" does not.
    ''' </summary>
    Friend Shared Function IsBasePagePath(ByVal path As String) As Boolean
        path = BaseClasses.Utils.StringUtils.InvariantUCase(path)
        If path.IndexOf(BaseClasses.Utils.StringUtils.InvariantUCase("\BaseApplicationPage.")) >= 0 OrElse path.IndexOf(BaseClasses.Utils.StringUtils.InvariantUCase("\BaseApplicationRecordControl.")) >= 0 OrElse path.IndexOf(BaseClasses.Utils.StringUtils.InvariantUCase("\BaseApplicationTableControl.")) >= 0 OrElse path.IndexOf(BaseClasses.Utils.StringUtils.InvariantUCase("\BaseApplicationUserControl.")) >= 0 Then
            Return True
        End If
        Return False
    End Function

    Friend Shared Function ReportPreviewException(ByVal ex As Exception) As String
        If IsNothing(ex) Then
            Return ""
        End If
        DesignerUtilities.LogUnhandledException(ex)
        ' The check searches the message text rather than the exception type; it returns "" so no
        ' error HTML is added and the report dialogs below are skipped.
        If ex.Message.IndexOf("OutOfMemoryException") >= 0 Then
            IsOutOfMemory = True
            MessageBox.Show("There is insufficient memory to preview this page.  Please close other applications or restart GalvaVik Designer.", "Out of Memory", MessageBoxButtons.OK, MessageBoxIcon.Hand)
            Return ""
        End If
        ' When ShouldReport agrees, the error report and then the support dialog are shown
        ' modally, each blocking until closed.
        If ErrorReportForm.ShouldReport(ex) Then
            Dim reportForm As New ErrorReportForm(ex)
            reportForm.ShowDialog()
            Dim supportDialog As New SupportForm()
            supportDialog.ShowDialog()
        End If
        Return "<font color=""red"">Exception occurred during preview: " & ex.Message & "</font>"
    End Function

    ''' <summary>
    ''' Nothing becomes ""; running this before ToWindowsNewlines keeps CRLF text from gaining an
    ''' extra carriage return.
    ''' </summary>
    Friend Shared Function NormalizeNewlines(ByVal text As String) As String
        If IsNothing(text) Then
            Return ""
        End If
        Return text.Replace(vbCrLf, vbLf)
    End Function

    ''' <summary>
    ''' Every LF gains a CR, so text that already contains CRLF would become CR CR LF; normalize it
    ''' first with NormalizeNewlines.
    ''' </summary>
    Friend Shared Function ToWindowsNewlines(ByVal text As String) As String
        If IsNothing(text) Then
            Return ""
        End If
        Return text.Replace(vbLf, vbCrLf)
    End Function

    ''' <summary>
    ''' Matching ignores case but the original casing outside the match is kept: for "a-B-b", "b"
    ''' and "x", the upper copy "A-B-B" gives index 4 and the result is "a-B-x".
    ''' </summary>
    Friend Shared Function ReplaceLastOccurrence(ByVal text As String, ByVal oldValue As String, ByVal newValue As String) As String
        If IsNothing(text) OrElse IsNothing(oldValue) Then
            Return text
        End If
        Dim position As Integer
        Dim result As String = text
        position = result.ToUpper(CultureInfo.InvariantCulture).LastIndexOf(oldValue.ToUpper(CultureInfo.InvariantCulture))
        If position >= 0 Then
            If position = 0 Then
                result = newValue & result.Substring(position + oldValue.Length)
            Else
                result = result.Substring(0, position) & newValue & result.Substring(position + oldValue.Length)
            End If
        End If
        Return result
    End Function

    ''' <summary>
    ''' Clears all four pending values, while ClearPendingDocument clears only the document and name
    ''' and keeps the path and session.
    ''' </summary>
    Friend Shared Sub ResetPendingState()
        PendingPagePath = ""
        PendingPageName = ""
        PendingSession = Nothing
        PendingDocument = Nothing
    End Sub

    Private Shared Sub ClearPendingDocument()
        PendingDocument = Nothing
        PendingPageName = ""
    End Sub

    ''' <summary>
    ''' Only exact lower-case .aspx or .ascx endings are mapped, and Replace changes every
    ''' occurrence in the path, not only the ending; the HTML path then maps to its XML definition
    ''' through ReplaceHtmlExtension.
    ''' </summary>
    Friend Shared Function LoadComponentDefinition(ByVal pagePath As String) As ComponentDefinition
        Try
            If pagePath.EndsWith(".aspx") Then
                pagePath = pagePath.Replace(".aspx", ".html")
            End If
            If pagePath.EndsWith(".ascx") Then
                pagePath = pagePath.Replace(".ascx", ".html")
            End If
            Dim definition As ComponentDefinition
            Dim xmlPath As String = DesignerUtilities.ReplaceHtmlExtension(pagePath)
            definition = Nothing
            If File.Exists(xmlPath) Then
                Try
                    ' On a read failure the user is told, the error is logged, and an empty
                    ' definition is returned instead of the cached one.
                    definition = DesignerCache.GetOrCreateComponentDefinition(xmlPath)
                Catch readError As Exception
                    MessageBox.Show("Error reading XML file: " & xmlPath & " Exception: " & readError.Message, "Error Reading File", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    DesignerUtilities.LogCaughtException(readError, "Error reading XML file", "GetComponentDefinition", EventLogEntryType.Error)
                    Return New ComponentDefinition()
                End Try
            Else
                definition = New ComponentDefinition()
                Dim pageName, directoryName As String
                Dim lastSlash As Integer
                Dim layoutPath As String = ""
                directoryName = ""
                pageName = ""
                ' Example: "C:\Proj\Pages\Home.html" gives layout "Pages\Home.html", directory
                ' "Pages" and name "Home"; a path with only one backslash leaves all three as "".
                lastSlash = pagePath.LastIndexOf("\")
                If lastSlash >= 0 Then
                    Dim previousSlash As Integer = pagePath.LastIndexOf("\", lastSlash - 1)
                    If previousSlash >= 0 Then
                        layoutPath = pagePath.Substring(previousSlash + 1)
                        directoryName = pagePath.Substring(previousSlash + 1, lastSlash - previousSlash - 1)
                        pageName = pagePath.Substring(lastSlash + 1)
                        pageName = pageName.Replace(".html", "")
                    End If
                End If
                definition.CreateOrUpdateSelfAttribute("GenerateDirectory", directoryName)
                definition.CreateOrUpdateSelfAttribute("Name", pageName)
                definition.CreateOrUpdateSelfAttribute("DisplayName", "")
                definition.CreateOrUpdateSelfAttribute("Layout", layoutPath)
                definition.CreateOrUpdateSelfAttribute("Type", "Page")
                definition.CreateOrUpdateSelfAttribute("Description", "")
            End If
            Return definition
        Catch ex As Exception
            ReportPreviewException(ex)
            Return New ComponentDefinition()
        End Try
    End Function

    ''' <summary>
    ''' Only the two listed type names give True; anything else, including Nothing, gives False.
    ''' </summary>
    Private Shared Function IsInputControlType(ByVal controlType As String) As Boolean
        Select Case controlType
            Case "FileUpload", "TextBox"
                Return True
        End Select
        Return False
    End Function

    ''' <summary>
    ''' Uses the loader registered as "primary"; a missing loader, a failed table lookup or a
    ''' missing table each give Nothing, and lookup exceptions are discarded.
    ''' </summary>
    Friend Shared Function FindPrimaryColumn(ByVal tableName As String, ByVal columnName As String) As BaseClasses.Data.BaseColumn
        Dim column As BaseClasses.Data.BaseColumn
        Dim table As BaseClasses.Data.TableDefinition
        Dim loader As TableDefinitionLoader = Nothing
        table = Nothing
        column = Nothing
        loader = DesignerCache.GetTableLoader("primary")
        If Not IsNothing(loader) Then
            Try
                table = loader.GetTableDefinition(tableName)
            Catch ex As Exception
            End Try
            If Not IsNothing(table) Then
                column = table.ColumnList.GetByInternalName(columnName)
            End If
        End If
        Return column
    End Function

    ''' <summary>
    ''' hasConsumers tells a PageSize-Consumers property set to "" apart from an absent one, since
    ''' both return "".
    ''' </summary>
    Friend Shared Function GetPageSizeConsumers(ByVal compositorName As String, ByVal definition As ComponentDefinition, ByRef hasConsumers As Boolean) As String
        hasConsumers = False
        If definition.IsCompositorExisting(compositorName) Then
            Dim propertyName As String
            Dim compositor As ComponentAttributeGroup = definition.GetCompositor(compositorName)
            propertyName = "PageSize-Consumers"
            If compositor.IsPropertyExists(propertyName, False) Then
                hasConsumers = True
                Return compositor.GetPropertyString(propertyName, False)
            End If
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Reads the text returned by ToDisplayPath, finds the first &lt;GEN:TEMPLATE, then the next
    ''' FILE="..." after it. For FILE="Row.html" the template file is Row.html. A blank or missing
    ''' thumbnail falls back to the no-image path. The result is always wrapped in double quotes, so
    ''' text without the tag yields two quote characters.
    ''' </summary>
    Friend Shared Function GetThumbnailImageTag(ByVal templatePath As String) As String
        Dim thumbnailPath As String, fileText As String = Nothing
        If File.Exists(templatePath) Then
            fileText = DesignerUtilities.ToDisplayPath(templatePath)
        End If
        thumbnailPath = ""
        If fileText IsNot Nothing AndAlso fileText <> "" Then
            Dim fileStart As Integer = -1
            If Regex.IsMatch(fileText, "<GEN:TEMPLATE", RegexOptions.IgnoreCase) Then
                Dim filePattern As Regex
                Dim searchStart As Integer = Regex.Match(fileText, "<GEN:TEMPLATE", RegexOptions.IgnoreCase).Index + Regex.Match(fileText, "<GEN:TEMPLATE", RegexOptions.IgnoreCase).Length
                filePattern = New Regex("FILE\s*=\s*""", RegexOptions.IgnoreCase)
                If filePattern.IsMatch(fileText, searchStart) Then
                    fileStart = filePattern.Match(fileText, searchStart).Index + filePattern.Match(fileText, searchStart).Length
                    Dim fileEnd As Integer = fileText.IndexOf("""", fileStart)
                    Dim templateFile As String = fileText.Substring(fileStart, fileEnd - fileStart)
                    thumbnailPath = DesignTemplateHelper.GetThumbnailPath(templateFile, "")
                    If thumbnailPath = "" OrElse Not File.Exists(thumbnailPath) Then
                        thumbnailPath = GalvaVik.Designer.SharedUtils.GetNoImageThumbnailPath()
                    End If
                End If
            End If
        End If
        thumbnailPath = """" & thumbnailPath & """"
        Return thumbnailPath
    End Function

    ''' <summary>
    ''' The order matters: "&lt;asp:ImageButton" runs before "&lt;asp:Image" because the shorter
    ''' prefix also matches the longer tag. Replacements ending in "&lt;!" turn the rest of the
    ''' original tag, up to its '&gt;', into a markup declaration the browser does not display.
    ''' </summary>
    Private Shared Sub ReplaceAspControlsWithHtml(ByRef markup As String)
        ReplaceTagPrefix(markup, "<asp:radiobuttonlist", "<table border=0><tr><td><input type=""radio"">Item 1</td></tr><tr><td><input type=""radio"">Item 2</td></tr><tr><td><input type=""radio"">Item 3</td></tr></table><!")
        ReplaceTagPrefix(markup, "<asp:textbox", "<input type=""text""><!")
        ReplaceTagPrefix(markup, "<asp:label", "MyText<!")
        ReplaceTagPrefix(markup, "<asp:checkbox", "<input type=""checkbox"">CheckboxText<!")
        ReplaceTagPrefix(markup, "<asp:listbox", "<select disabled size=""4""><!")
        ReplaceTagPrefix(markup, "<asp:listitem", "<option><!")
        ReplaceTagPrefix(markup, "<asp:listitem", "<option><!")
        ReplaceTagPrefix(markup, "<asp:listitem", "<option><!")
        ReplaceTagPrefix(markup, "<asp:listitem", "<option><!")
        ReplaceTagPrefix(markup, "<asp:listitem", "<option><!")
        ReplaceTagPrefix(markup, "<asp:ImageButton", "<img")
        ReplaceTagPrefix(markup, "<asp:Image", "<img")
        ReplaceTagPrefix(markup, "</asp:listitem", "</option><!")
        ReplaceTagPrefix(markup, "</asp:listitem", "</option><!")
        ReplaceTagPrefix(markup, "</asp:listitem", "</option><!")
        ReplaceTagPrefix(markup, "</asp:listitem", "</option><!")
        ReplaceTagPrefix(markup, "</asp:listitem", "</option><!")
        ReplaceTagPrefix(markup, "</asp:radiobuttonlist", "<!")
        ReplaceTagPrefix(markup, "</asp:dropdownlist", "</select><!")
        ReplaceTagPrefix(markup, "</asp:listbox", "</select><!")
        ReplaceTagPrefix(markup, "</asp:listitem", "</option><!")
    End Sub

    ''' <summary>
    ''' Replaces the tag text wherever it appears, ignoring case, and modifies the caller's string.
    ''' The next search starts just after the inserted replacement text.
    ''' </summary>
    Private Shared Sub ReplaceTagPrefix(ByRef markup As String, ByVal tag As String, ByVal replacement As String)
        Dim position As Integer = 0
        While position >= 0
            ' The upper-case copy is rebuilt each pass because every replacement changes the
            ' length and offsets of markup.
            Dim upperMarkup As String = markup.ToUpper(CultureInfo.InvariantCulture)
            position = upperMarkup.IndexOf(tag.ToUpper(CultureInfo.InvariantCulture), position)
            If position >= 0 Then
                Dim before As String = ""
                Dim after As String = ""
                If position > 0 Then
                    before = markup.Substring(0, position)
                End If
                ' Example: in "<asp:label ID=a>", "<asp:label" becomes "MyText<!" and the next
                ' search starts at 8, giving "MyText<! ID=a>". When the tag ends the markup,
                ' position is not advanced and the next search starts at the replacement.
                If position + tag.Length <= upperMarkup.Length - 1 Then
                    after = markup.Substring(position + tag.Length)
                    position = position + replacement.Length
                End If
                markup = before & replacement & after
            End If
        End While
    End Sub

    ''' <summary>
    ''' Removes each span from a start tag through the end of the next end tag, ignoring case. For
    ''' "a&lt;X&gt;b&lt;/X&gt;c&lt;X&gt;d" with "&lt;x&gt;" and "&lt;/x&gt;", the result is
    ''' "ac&lt;X&gt;d". A start tag with no later end tag stops the loop and stays in place.
    ''' </summary>
    Friend Shared Sub RemoveTagSection(ByRef markup As String, ByVal startTag As String, ByVal endTag As String)
        Dim startPosition As Integer
        Dim upperMarkup As String = markup.ToUpper()
        startPosition = upperMarkup.IndexOf(startTag.ToUpper())
        While startPosition >= 0
            Dim endPosition As Integer = upperMarkup.IndexOf(endTag.ToUpper(), startPosition)
            If endPosition < 0 Then
                Exit While
            End If
            markup = markup.Substring(0, startPosition) & markup.Substring(endPosition + endTag.Length)
            upperMarkup = markup.ToUpper()
            If startPosition >= upperMarkup.Length Then
                Return
            End If
            ' The search resumes at the same index because the removal shifted the following text
            ' back onto it.
            startPosition = upperMarkup.IndexOf(startTag.ToUpper(), startPosition)
        End While
    End Sub

    ''' <summary>
    ''' Returns Nothing for a Nothing definition, an empty name or an unknown compositor; an
    ''' exception is reported, possibly with dialogs, and also yields Nothing.
    ''' </summary>
    Friend Shared Function GetCompositorSafe(ByVal definition As ComponentDefinition, ByVal compositorName As String) As ComponentAttributeGroup
        Dim compositor As ComponentAttributeGroup = Nothing
        Try
            If Not IsNothing(definition) AndAlso compositorName <> "" AndAlso definition.IsCompositorExisting(compositorName) Then
                compositor = definition.GetCompositor(compositorName)
            End If
        Catch ex As Exception
            ReportPreviewException(ex)
        End Try
        Return compositor
    End Function

End Class
End Namespace
