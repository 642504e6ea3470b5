' Resource and culture helpers for the designer: a shared list of specific cultures built once
' when the class is first used, lookups of localized strings from the session's UI culture, and
' construction of data-binding expressions and .resx file paths. The culture dumps walk
' SupportedCultures and write one line per culture. Exports work from a source path that each
' resource set resolves from the target item's name. Each export reads the target and the source
' with ResX readers into ordinal sorted lists, merges them, and rewrites the target file whole.
' The two string lookups return the key itself on any failure.
Imports GalvaVik.Designer
Imports GalvaVik.Designer.ComponentDefinitions.Extensions
Imports GalvaVik.DesignerUI.Editing

Namespace Designer.X
Partial Friend Class ResourceHelper

    ' Canonical Utilties
    Friend Shared InvariantCulture As System.Globalization.CultureInfo = System.Globalization.CultureInfo.InvariantCulture

    ' SHARABLE GLOBALS --- When you modify these, you'll have to recompile all the interacing object code.
    Friend Shared SupportedCultures() As System.Globalization.CultureInfo
    Friend Shared CultureAliases(,) As String = {{"zh", "zh-CHT"}}
    Friend Const AjaxResourceAssembly As String = "AjaxControlToolkit.resources.dll"

    'Static Constructor:  This exists to force us to initialize the SupportedCultures global.
    Shared Sub New()
        ' The formatting culture is switched to each candidate below, so the caller's culture is
        ' saved here and restored in the Finally whatever happens.
        Dim currentUICultureHold As System.Globalization.CultureInfo = System.Threading.Thread.CurrentThread.CurrentCulture
        ' A failure outside the per-culture loop is swallowed, leaving SupportedCultures as
        ' assigned up to that point, or Nothing if the ReDim was not reached.
        Try
            Dim cultureList As System.Collections.IDictionary
            ' The SortedList keeps entries ordered by culture name, so SupportedCultures comes out
            ' sorted.
            cultureList = New System.Collections.SortedList
            For Each c As System.Globalization.CultureInfo In System.Globalization.CultureInfo.GetCultures(System.Globalization.CultureTypes.SpecificCultures)
                ' A culture for which the assignment or the Add throws, including a second culture
                ' with the same name, falls into the empty Catch and is left out of the list.
                Try
                    'The ky-KZ culture does not have number formatting
                    'options available with Windows 2003 right now.
                    If c.Name <> "ky-KZ" Then
                        System.Threading.Thread.CurrentThread.CurrentCulture = c
                        cultureList.Add(c.ToString(), c)
                    End If
                Catch ex As Exception

                End Try
            Next

            ' The array is sized from the number of accepted cultures; with none accepted the
            ' upper bound is -1, which gives an empty array.
            ReDim SupportedCultures(cultureList.Count - 1)
            Dim i As Integer = 0
            For Each kvp As System.Collections.DictionaryEntry In cultureList
                SupportedCultures(i) = CType(kvp.Value, System.Globalization.CultureInfo)
                i = i + 1
            Next

        Catch ex As Exception

        Finally
            System.Threading.Thread.CurrentThread.CurrentCulture = currentUICultureHold
        End Try
    End Sub

    ''' <summary>
    ''' Builds an ASP.NET data-binding expression that looks the key up at run time and then
    ''' replaces each {name} placeholder. Example: key "Title", app short name "Shop" and
    ''' replacements {"Count": "3"} give &lt;%# GetResourceValue("Title", "Shop").Replace("{Count}",
    ''' "3") %&gt;. The Replace calls follow the Hashtable's enumeration order, which is
    ''' unspecified. A Nothing replacements table, or any other exception, yields the bare key.
    ''' </summary>
    Friend Shared Function BuildResourceExpression(ByVal key As String, ByVal replacements As Hashtable) As String
        Try
            Dim appName As String = DesignerContext.GetApplicationShortName()
            Dim expression As New System.Text.StringBuilder("GetResourceValue(""" & key & """, """ & appName & """)")
            For Each keyObject As Object In replacements.Keys
                Dim replaceKey As String = CStr(keyObject)
                Dim replaceValue As String = CStr(replacements(replaceKey))
                expression.Append(".Replace(""{" & replaceKey & "}"", """ & replaceValue & """)")
            Next
            Dim result As String = "<%# " & expression.ToString() & " %>"
            If result Is Nothing Then
                Return key
            End If
            Return result
        Catch ex As Exception
            Return key
        End Try
    End Function

    ''' <summary>
    ''' Looks the key up in the global resource manager for the culture named in the session's
    ''' DesignerUICulture item, and ResourceManager falls back through parent cultures to the
    ''' neutral resources. A missing session item, an unknown culture name, a missing entry or any
    ''' other failure all return the key, e.g. "Save" with no entry yields "Save".
    ''' </summary>
    Friend Shared Function GetLocalizedString(ByVal key As String) As String
        Try
            Dim culture As System.Globalization.CultureInfo
            Dim resourceManager As System.Resources.ResourceManager = DesignerCache.GetGlobalResourceManager()
            Dim cultureName As String = CStr(SessionState.Item("DesignerUICulture"))
            If cultureName Is Nothing Then
                ' This is caught just below, so callers receive the key rather than this error.
                Throw New ArgumentNullException("SessionState.Item:DesignerUICulture", "Designer internal error")
            End If
            culture = New System.Globalization.CultureInfo(cultureName)
            Dim value As String = resourceManager.GetString(key, culture)
            If value Is Nothing Then
                Return key
            End If
            Return value
        Catch ex As Exception
            Return key
        End Try
    End Function

    ''' <summary>
    ''' Only an ImlLiteral value for the TableName property is resolved; every other combination
    ''' returns an empty string, not the input value.
    ''' </summary>
    Friend Shared Function ResolveTableNameLiteral(ByVal value As String, ByVal propertyName As String, ByVal valueType As String, ByVal builder As Object) As String
        Select Case valueType
            Case "ImlLiteral"
                'LHS is the parent value
                'RHS is the current value
                If propertyName = "TableName" Then
                    ' builder must be a ComponentDefinition here; otherwise DirectCast throws
                    ' InvalidCastException, and nothing in this method catches it.
                    Dim componentDefinition As GalvaVik.Designer.ComponentDefinitions.ComponentDefinition = DirectCast(builder, GalvaVik.Designer.ComponentDefinitions.ComponentDefinition)

                    'Find the Table Compositor
                    Dim tblName As String = ""
                    Dim listCompositors As New ArrayList()
                    listCompositors.Add("Table")
                    Dim compResults As IList = componentDefinition.SelectCompositors(listCompositors)
                    ' Only the first compositor returned for "Table" is used, and an empty result
                    ' makes this index throw.
                    Dim compositor As GalvaVik.Designer.ComponentDefinitions.ComponentAttributeGroup = DirectCast(compResults(0), GalvaVik.Designer.ComponentDefinitions.ComponentAttributeGroup)
                    tblName = compositor.GetAttribute("Table")
                    ' Example: value "SELECT * FROM {TableName}" with a Table attribute of
                    ' "Orders" gives "SELECT * FROM Orders".
                    Return value.Replace("{TableName}", tblName)
                End If
        End Select
        Return ""
    End Function

    Friend Shared Function GetSupportedCultures() As System.Globalization.CultureInfo()
        ' Returns the shared array itself, so changing an element through the result changes it
        ' for every user of SupportedCultures.
        Return SupportedCultures
    End Function

    ''' <summary>
    ''' value first goes through ReplaceNamedFormatSpecifiers with arg1, and the result then serves
    ''' as a composite format string. The String array is passed as the ParamArray itself, so arg2
    ''' fills {0} and is the only argument. A placeholder above {0} or an unbalanced brace makes
    ''' String.Format throw, and this method does not catch it.
    ''' </summary>
    Friend Shared Function FormatNamedSpecifiers(ByVal value As String, ByVal arg1 As String, ByVal arg2 As String) As String
        Dim formatString As String = BaseClasses.Utils.StringUtils.ReplaceNamedFormatSpecifiers(value, True, True, New String() {arg1})
        Return String.Format(formatString, New String() {arg2})
    End Function

    Friend Shared Function GetNonEmptyCultures() As System.Globalization.CultureInfo()

        'Create a List of all cultures, excluding the invariant culture "".
        Dim allUICultures() As System.Globalization.CultureInfo = System.Globalization.CultureInfo.GetCultures(System.Globalization.CultureTypes.AllCultures)

        ' The array is first sized for every culture and later trimmed to the number kept. For
        ' example, 10 cultures that include the invariant culture and ky-KZ leave 8.
        Dim count As Integer = allUICultures.Length - 1

        Dim uiCultures(count) As System.Globalization.CultureInfo

        Dim i As Integer = 0
        For Each ic As System.Globalization.CultureInfo In allUICultures
            If ic.Name <> "ky-KZ" AndAlso ic.Name <> "" Then
                uiCultures(i) = ic
                i = i + 1
            End If
        Next
        ' i counts the cultures copied, and ReDim Preserve drops the unused trailing slots.
        ReDim Preserve uiCultures(i - 1)
        Return uiCultures
    End Function

    ''' <summary>
    ''' The application's resource file sits in App_GlobalResources for .NET 2.0 and 3.5, and in Bin
    ''' for every other framework setting. Example: app "Shop", culture "fr-FR" and .NET 3.5 give
    ''' the code path plus \App_GlobalResources\Shop.fr-FR.resx.
    ''' </summary>
    Friend Shared Function GetResxPath(ByVal cultureName As String) As String
        Dim frameworkVersion As DesignerSettings.WhichFrameworkVersion = AppInfoSettings.Current.GetFrameworkFromString()
        Dim appName As String = DesignerContext.GetApplicationShortName()
        Dim folder As String
        If frameworkVersion = DesignerSettings.WhichFrameworkVersion.Net35 OrElse frameworkVersion = DesignerSettings.WhichFrameworkVersion.Net20 Then
            folder = "\App_GlobalResources\"
        Else
            folder = "\Bin\"
        End If
        Return SharedUtils.GetCodePath() & folder & appName & "." & cultureName & ".resx"
    End Function

    ''' <summary>
    ''' Unlike GetResxPath, this always uses Bin whatever the framework, e.g. the code path plus
    ''' \Bin\BaseClasses.de.resx for "de".
    ''' </summary>
    Friend Shared Function GetBaseClassesResxPath(ByVal cultureName As String) As String
        Dim prefix As String = "BaseClasses"
        Dim folder As String = "\Bin\"
        Return SharedUtils.GetCodePath() & folder & prefix & "." & cultureName & ".resx"
    End Function

    ''' <summary>
    ''' Lists the application's .resx files whose culture part starts with the two-letter prefix of
    ''' the session's culture.
    ''' </summary>
    Friend Shared Function GetUiResxFiles() As String()
        Dim currentDir As String = SharedUtils.GetApplicationPath("Bin", "")
        'Find the default extension
        Dim defaultExtension As String = CStr(SessionState.Item("DesignerUICulture"))
        If defaultExtension Is Nothing Then
            ' Unlike in GetLocalizedString, this error is not caught here and reaches the caller.
            Throw New ArgumentNullException("HSessionState.Item:DesignerUICulture")
        End If
        ' Example: "de-DE" becomes "de", and the pattern Shop.de*.resx matches Shop.de.resx,
        ' Shop.de-DE.resx and Shop.de-AT.resx. A culture name shorter than two characters makes
        ' Substring throw ArgumentOutOfRangeException.
        defaultExtension = defaultExtension.Substring(0, 2) 'first two characters
        ' GetFiles searches only the top directory, not subfolders.
        Return System.IO.Directory.GetFiles(currentDir, DesignerContext.GetApplicationShortName() & "." & defaultExtension & "*.resx")
    End Function

    ''' <summary>
    ''' Failures are ignored, e.g. when the file does not exist yet; the write that follows in
    ''' ExportResources then creates the file or raises its own error.
    ''' </summary>
    Private Shared Sub ClearReadOnlyFlag(ByVal filePath As String)
        Try
            BaseClasses.Utils.FileUtils.SetFileReadOnly(filePath, False)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Each set is merged into the same target file in turn, so when two sets carry the same key
    ''' the later one wins: AjaxControlToolkit over BaseClasses over Application.
    ''' </summary>
    Friend Shared Sub ExportAllResources(ByVal source As DesignerItem, ByVal target As DesignerItem)
        ExportResources("Application", target)
        ExportResources("BaseClasses", target)
        ExportResources("AjaxControlToolkit", target)
    End Sub

    ''' <summary>
    ''' Uses the same order and precedence as ExportAllResources, with the key filter and the column
    ''' overrides applied to each set.
    ''' </summary>
    Friend Shared Sub ExportAllResourcesFiltered(ByVal source As DesignerItem, ByVal target As DesignerItem, ByVal keys As ArrayList, ByVal columns As ColumnUpdateSet)
        ExportResources("Application", target, keys, columns)
        ExportResources("BaseClasses", target, keys, columns)
        ExportResources("AjaxControlToolkit", target, keys, columns)
    End Sub

    Friend Shared Sub DumpCurrencyFormats(ByVal number As Double, ByVal fileName As String)
        ' Example: 1234.5 is written as $1,234.50 on the en-US line.
        DumpNumberFormats("C", number, fileName)
    End Sub

    Friend Shared Sub DumpCaseConversions(ByVal text As String, ByVal toUpper As Boolean, ByVal fileName As String)
        Dim output As New System.Text.StringBuilder()
        If toUpper Then
            output.Append("START(Uppercase of " & text & ")" & vbCrLf)
        Else
            output.Append("START(Lowercase of " & text & ")" & vbCrLf)
        End If
        ' Writes one line per supported culture, and a culture whose conversion throws is left out
        ' silently. The culture matters for letters such as "i", which ToUpper with tr-TR turns
        ' into a dotted capital İ.
        For Each culture As System.Globalization.CultureInfo In SupportedCultures
            Try
                Dim converted As String = ""
                Dim line As String = ""
                If toUpper Then
                    converted = text.ToUpper(culture)
                    line = text & ".ToUpper(" & culture.ToString() & ") = " & converted
                Else
                    converted = text.ToLower(culture)
                    line = text & ".ToLower(System.Globalization.CultureInfo.InvariantCulture)(" & culture.ToString() & ") = " & converted
                End If
                output.Append(line & vbCrLf)
            Catch ex As Exception
            End Try
        Next
        If toUpper Then
            output.Append("END(Uppercase of " & text & ")" & vbCrLf)
        Else
            output.Append("END(Lowercase of " & text & ")" & vbCrLf)
        End If
        ' If CheckIfSaveSuccess refuses, the report is dropped and nothing is written.
        If MigrationHelpers.CheckIfSaveSuccess(fileName, False, True, "saved") Then
            SharedUtils.WriteTextFile(fileName, output.ToString(), False, True)
        End If
    End Sub

    Friend Shared Sub DumpDateFormats(ByVal dateToPrint As DateTime, ByVal fileName As String)
        Dim output As New System.Text.StringBuilder()
        ' The header and footer use the thread's current culture.
        output.Append("START(" & dateToPrint.ToString() & ")" & vbCrLf)
        For Each culture As System.Globalization.CultureInfo In SupportedCultures
            Try
                ' Each line uses the culture's own default date and time pattern.
                Dim formatted As String = dateToPrint.ToString(culture)
                Dim line As String = "dateToPrint.ToString(" & culture.ToString() & ") = " & formatted
                output.Append(line & vbCrLf)
            Catch ex As Exception
            End Try
        Next
        output.Append("END(" & dateToPrint.ToString() & ")" & vbCrLf)
        If MigrationHelpers.CheckIfSaveSuccess(fileName, False, True, "saved") Then
            SharedUtils.WriteTextFile(fileName, output.ToString(), False, True)
        End If
    End Sub

    Friend Shared Sub DumpNumberFormats(ByVal format As String, ByVal number As Double, ByVal fileName As String)
        Dim output As New System.Text.StringBuilder()
        output.Append("START(" & number.ToString() & ")" & vbCrLf)
        For Each culture As System.Globalization.CultureInfo In SupportedCultures
            Try
                ' format may be any standard or custom numeric format string. If it is rejected,
                ' the FormatException drops that culture's line instead of stopping the report.
                Dim formatted As String = number.ToString(format, culture)
                Dim line As String = "number.ToString(""" & format & """, " & culture.ToString() & ") = " & formatted
                output.Append(line & vbCrLf)
            Catch ex As Exception
            End Try
        Next
        output.Append("END(" & number.ToString() & ")" & vbCrLf)
        If MigrationHelpers.CheckIfSaveSuccess(fileName, False, True, "saved") Then
            SharedUtils.WriteTextFile(fileName, output.ToString(), False, True)
        End If
    End Sub

    Friend Enum ResxUpdateStatus
        MasterNotExisting
        CreatedAppFromMaster
        MasterToAppCopyFailed
        MasterToAppCopySucceeded
        MasterToAppCopyNotNecessary
    End Enum

    ''' <summary>
    ''' The resource file of one resource set ("Application", "BaseClasses", "AjaxControlToolkit")
    ''' for the given culture.
    ''' </summary>
    Private Shared Function GetResourceSetPath(ByVal resourceSet As String, ByVal cultureName As String) As String
        Select Case resourceSet
            Case "Application"
                Return GetResxPath(cultureName)
            Case "BaseClasses"
                Return GetBaseClassesResxPath(cultureName)
            Case Else
                ' Other sets are looked up in Bin by name, e.g. "AjaxControlToolkit" and "fr" give
                ' the code path plus \Bin\AjaxControlToolkit.fr.resx.
                Return SharedUtils.GetCodePath() & "\Bin\" & resourceSet & "." & cultureName & ".resx"
        End Select
    End Function

    ''' <summary>
    ''' Copies the entries of a resource set, for the target's culture, into the target file:
    ''' entries already there are overwritten, the others kept. With keys, only those entries are
    ''' copied; with columns, an entry named among its column names takes the column value.
    ''' A resource set with no file for that culture copies nothing.
    ''' </summary>
    Private Shared Sub ExportResources(ByVal resourceSet As String, ByVal target As DesignerItem, Optional ByVal keys As ArrayList = Nothing, Optional ByVal columns As ColumnUpdateSet = Nothing)
        ' target.Name is used as the culture name, so a target named "fr-FR" pulls from each set's
        ' fr-FR file.
        Dim sourcePath As String = GetResourceSetPath(resourceSet, target.Name)
        If Not System.IO.File.Exists(sourcePath) Then Return

        ' Ordinal comparison keeps keys that differ only in case apart and fixes the order in
        ' which entries are written.
        Dim entries As New SortedList(StringComparer.Ordinal)
        ' The existing target entries are loaded first, so source entries overwrite them while
        ' entries found only in the target survive.
        If System.IO.File.Exists(target.FilePath) Then ReadResources(target.FilePath, entries)
        Dim exported As New SortedList(StringComparer.Ordinal)
        ReadResources(sourcePath, exported)
        For Each entry As DictionaryEntry In exported
            Dim key As String = CStr(entry.Key)
            ' Key filtering is exact: ArrayList.Contains compares with Equals, so "save" does not
            ' select "Save".
            If keys IsNot Nothing AndAlso Not keys.Contains(key) Then Continue For
            Dim value As Object = entry.Value
            If columns IsNot Nothing Then
                Dim index As Integer = columns.ColumnNames.IndexOf(key)
                ' Example: if ColumnNames holds "Save" at index 2, the entry Save is written with
                ' ColumnValues(2) instead of the source value.
                If index >= 0 Then value = columns.ColumnValues(index)
            End If
            entries(key) = value
        Next

        ' The writer replaces the target file with the full merged list, so the read-only flag is
        ' cleared first.
        ClearReadOnlyFlag(target.FilePath)
        ' The file is generated when the writer is disposed at End Using, and nothing is written
        ' before then.
        Using writer As New System.Resources.ResXResourceWriter(target.FilePath)
            For Each entry As DictionaryEntry In entries
                writer.AddResource(CStr(entry.Key), entry.Value)
            Next
        End Using
    End Sub

    Private Shared Sub ReadResources(ByVal filePath As String, ByVal entries As SortedList)
        Using reader As New System.Resources.ResXResourceReader(filePath)
            For Each entry As DictionaryEntry In reader
                ' Entries are stored through the indexer, so a key already present is overwritten
                ' rather than raising a duplicate-key error.
                entries(CStr(entry.Key)) = entry.Value
            Next
        End Using
    End Sub

    ''' <summary>
    ''' The designer's template of a resource file, for the culture of item:
    ''' designer path\templateFolder\templateName.culture.resx.
    ''' </summary>
    Friend Shared Function GetTemplateResourcePath(ByVal item As DesignerItem, ByVal templateName As String, ByVal templateFolder As String) As String
        ' Trimming backslashes lets "\Templates\" and "Templates" name the same folder. Example:
        ' template "Strings" and an item named "fr-FR" give the file name Strings.fr-FR.resx.
        Return SharedUtils.GetDesignerPath(templateFolder.Trim("\"c), templateName & "." & item.Name & ".resx")
    End Function

End Class
End Namespace
