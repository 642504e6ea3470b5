Imports System.Management
Imports System.Text

Namespace Designer

    ''' <summary>
    ''' Turns table, page and control names into identifiers, class names, file names and display
    ''' names. The class names for a table follow NamingPolicy; the template-based generator adds
    ''' TView, TController, TFactory and ITable (ITInterface is written I + T).
    ''' </summary>
    Friend NotInheritable Class NameFormatter

        Private Sub New()
        End Sub

        ''' <summary>The kinds of file generated for a page or a user control.</summary>
        Friend Enum GeneratedFileType
            Page
            PageSafeClass
            PageGeneratedClass
            Component
            ComponentSafeClass
            ComponentGeneratedClass
        End Enum

#Region "Identifiers"

        ''' <summary>
        ''' A name usable as an identifier: every character that is not a letter, digit or
        ''' underscore becomes "_", and a name starting with a digit gets a leading "_".
        ''' "Order Details" gives "Order_Details", "2005 Sales" gives "_2005_Sales".
        ''' </summary>
        Friend Shared Function ToIdentifier(ByVal name As String) As String
            If String.IsNullOrEmpty(name) Then Return ""
            Dim sb As New StringBuilder(name.Length + 1)
            For Each ch As Char In name.Trim()
                If Char.IsLetterOrDigit(ch) OrElse ch = "_"c Then
                    sb.Append(ch)
                Else
                    sb.Append("_"c)
                End If
            Next
            If sb.Length > 0 AndAlso Char.IsDigit(sb(0)) Then sb.Insert(0, "_"c)
            Return sb.ToString()
        End Function

        Friend Shared Function ToFileName(ByVal name As String) As String
            Return ToIdentifier(name)
        End Function

        ''' <summary>An identifier starting with an upper-case letter.</summary>
        Friend Shared Function ToClassName(ByVal name As String) As String
            Return ChangeFirstCharacterCase(ToIdentifier(name))
        End Function

        Friend Shared Function FormatName(ByVal name As String) As String
            Return ToIdentifier(name)
        End Function

        Friend Shared Function ToConsumerName(ByVal name As String) As String
            Return ToIdentifier(name)
        End Function

        ''' <summary>The identifier of an older release: the same as ToIdentifier.</summary>
        Friend Shared Function convertStringToLegalNetObjectStringBackwardsCompatible(ByVal name As String) As String
            Return ToIdentifier(name)
        End Function

        Friend Shared Function StripOffLeadingUnderscore(ByVal name As String) As String
            If name Is Nothing Then Return Nothing
            Return name.TrimStart("_"c)
        End Function

        ''' <summary>The first character in upper case.</summary>
        Friend Shared Function ChangeFirstCharacterCase(ByVal name As String) As String
            If String.IsNullOrEmpty(name) Then Return name
            Return Char.ToUpperInvariant(name(0)) & name.Substring(1)
        End Function

        ''' <summary>
        ''' Words of the name: "_" becomes a space and a space goes before each upper-case letter
        ''' that follows a lower-case one ("OrderDate" and "order_date" give "Order Date" and
        ''' "order date").
        ''' </summary>
        Friend Shared Function ToDisplayName(ByVal name As String) As String
            If String.IsNullOrEmpty(name) Then Return ""
            Dim sb As New StringBuilder()
            Dim previous As Char = " "c
            For Each ch As Char In name.Replace("_"c, " "c)
                If Char.IsUpper(ch) AndAlso Char.IsLower(previous) Then sb.Append(" "c)
                sb.Append(ch)
                previous = ch
            Next
            Return sb.ToString().Trim()
        End Function

        ''' <summary>Ids in a comma list each put in single quotes: a,b gives 'a','b'.</summary>
        Friend Shared Function QuoteIDs(ByVal ids As String) As String
            If String.IsNullOrEmpty(ids) Then Return ids
            Dim parts() As String = ids.Split(","c)
            For i As Integer = 0 To parts.Length - 1
                Dim id As String = parts(i).Trim().Trim("'"c)
                parts(i) = "'" & id & "'"
            Next
            Return String.Join(",", parts)
        End Function

        ''' <summary>A value for a single-quoted script string: ' becomes \' and \ becomes \\.</summary>
        Friend Shared Function EncodeForBreakingSingleQuotes(ByVal value As String) As String
            If value Is Nothing Then Return Nothing
            Return value.Replace("\", "\\").Replace("'", "\'")
        End Function

        ''' <summary>
        ''' The control of the table a record control is repeated in: "OrdersRecordControl" gives
        ''' "OrdersTableControl"; other names are kept.
        ''' </summary>
        Friend Shared Function GetParentOfGrid(ByVal recordControlName As String) As String
            If recordControlName IsNot Nothing AndAlso recordControlName.EndsWith("RecordControl", StringComparison.Ordinal) Then
                Return recordControlName.Substring(0, recordControlName.Length - "RecordControl".Length) & "TableControl"
            End If
            Return recordControlName
        End Function

        ''' <summary>
        ''' The name of a repeated item template instance as used by the code: the name of the
        ''' record control of the grid.
        ''' </summary>
        Friend Shared Function ConvertTemplateInstanceToSGPInstance(ByVal instanceName As String) As String
            Return ToIdentifier(instanceName)
        End Function

        ''' <summary>The table control id a control id starts with ("OrdersTableControl_Name" gives "OrdersTableControl").</summary>
        Friend Shared Function GetTableBeanIdFromControlId(ByVal controlId As String) As String
            If controlId Is Nothing Then Return Nothing
            Dim cut As Integer = controlId.IndexOf("_"c)
            If cut > 0 Then Return controlId.Substring(0, cut)
            Return controlId
        End Function

        ''' <summary>The handler of a control's event: Control_Event, prefixed by the control's path id when given.</summary>
        Friend Shared Function GetControlMethodEventName(ByVal controlName As String, ByVal eventName As String, ByVal pathId As String) As String
            Return If(pathId, "") & ToIdentifier(controlName) & "_" & eventName
        End Function

        ' The names the code generator and the source locator use.
        Friend Shared Function GetSafeCodeBehindClassName(ByVal name As String) As String
            Return NamingPolicy.GetSafeCodeBehindClassName(name)
        End Function

        Friend Shared Function GetGenCodeBehindClassName(ByVal name As String) As String
            Return NamingPolicy.GetGenCodeBehindClassName(name)
        End Function

        Friend Shared Function GetTableSqlAccessClassName(ByVal tableName As String, ByVal connection As Object, ByVal qualified As Boolean) As String
            Return NamingPolicy.GetTableSqlAccessClassName(tableName, connection, qualified)
        End Function

#End Region

#Region "Classes and files of a table"

        Friend Shared Function GetClassName(ByVal tableName As String) As String
            Return ToClassName(tableName)
        End Function

        Friend Shared Function GetTableClassName(ByVal tableName As String) As String
            Return NamingPolicy.GetTableAccessClassName(tableName)
        End Function

        Friend Shared Function GetRecordClassName(ByVal tableName As String) As String
            Return NamingPolicy.GetRecordClassName(tableName)
        End Function

        Friend Shared Function GetViewClassName(ByVal tableName As String) As String
            Return NamingPolicy.GetClassName(tableName) & "View"
        End Function

        Friend Shared Function GetControllerClassName(ByVal tableName As String) As String
            Return NamingPolicy.GetClassName(tableName) & "Controller"
        End Function

        Friend Shared Function GetFactoryClassName(ByVal tableName As String) As String
            Return NamingPolicy.GetClassName(tableName) & "Factory"
        End Function

        Friend Shared Function GetInterfaceClassName(ByVal tableName As String) As String
            Return "I" & NamingPolicy.GetClassName(tableName)
        End Function

        Friend Shared Function CodeFile(ByVal className As String, ByVal language As CodeLanguage) As String
            Return className & "." & GetFileExtension(GeneratedFileType.PageGeneratedClass, language)
        End Function

        Friend Shared Function GetClassFileName(ByVal tableName As String, ByVal language As CodeLanguage) As String
            Return CodeFile(GetClassName(tableName), language)
        End Function

        Friend Shared Function GetBaseFileName(ByVal tableName As String, ByVal language As Object, ByVal withExtension As Boolean) As String
            Dim name As String = NamingPolicy.BasePrefix & GetClassName(tableName)
            If withExtension Then Return CodeFile(name, CType(language, CodeLanguage))
            Return name
        End Function

        Friend Shared Function GetBaseClassFileName(ByVal tableName As String, ByVal language As CodeLanguage) As String
            Return GetBaseFileName(tableName, language, True)
        End Function

        Friend Shared Function GetTableFileName(ByVal tableName As String, ByVal language As CodeLanguage) As String
            Return CodeFile(GetTableClassName(tableName), language)
        End Function

        ''' <summary>The definition (XML) file of a table, the same file as GetDefinitionFileName.</summary>
        Friend Shared Function GetTableFileName(ByVal tableName As String) As String
            Return GetDefinitionFileName(tableName)
        End Function

        Friend Shared Function GetRecordFileName(ByVal tableName As String, ByVal language As CodeLanguage) As String
            Return CodeFile(GetRecordClassName(tableName), language)
        End Function

        Friend Shared Function GetViewFileName(ByVal tableName As String, ByVal language As CodeLanguage) As String
            Return CodeFile(GetViewClassName(tableName), language)
        End Function

        Friend Shared Function GetControllerFileName(ByVal tableName As String, ByVal language As CodeLanguage) As String
            Return CodeFile(GetControllerClassName(tableName), language)
        End Function

        Friend Shared Function GetFactoryFileName(ByVal tableName As String, ByVal language As CodeLanguage) As String
            Return CodeFile(GetFactoryClassName(tableName), language)
        End Function

        Friend Shared Function GetInterfaceFileName(ByVal tableName As String, ByVal language As CodeLanguage) As String
            Return CodeFile(GetInterfaceClassName(tableName), language)
        End Function

        ''' <summary>The definition (XML) file of a table in the data access folder (NamingPolicy.GetTbfFileName).</summary>
        Friend Shared Function GetDefinitionFileName(ByVal tableName As String) As String
            Return NamingPolicy.GetTbfFileName(tableName)
        End Function

        ''' <summary>Where the component definition of a table is kept, relative to the data access folder.</summary>
        Friend Shared Function GetCDFLocation(ByVal tableName As String) As String
            Return GetDefinitionFileName(tableName)
        End Function

        ''' <summary>The project file of an application's data access code.</summary>
        Friend Shared Function GetProjectName(ByVal applicationName As String) As String
            Return ToIdentifier(applicationName) & ".xml"
        End Function

        ''' <summary>The format string a column's values are shown with.</summary>
        Friend Shared Function GetColumnFormat(ByVal column As BaseClasses.Data.BaseColumn) As String
            If column Is Nothing Then Return ""
            Return column.ToDisplayStringFormat
        End Function

        ''' <summary>The language of the open application's code: "VB" or "CSharp".</summary>
        Friend Shared Function GetProgrammingLanguage() As String
            Return DesignerSettings.GetCodeLanguageString(AppInfoSettings.Current.GetCodeLanguageFromString())
        End Function

        ''' <summary>
        ''' The extension (without the leading dot) of a generated file: aspx and ascx for the
        ''' markup, aspx.vb / ascx.cs for the code-behind, vb or cs for a generated class.
        ''' </summary>
        Friend Shared Function GetFileExtension(ByVal fileType As GeneratedFileType, ByVal language As CodeLanguage) As String
            Dim code As String = If(language = CodeLanguage.CSharp, "cs", "vb")
            Select Case fileType
                Case GeneratedFileType.Page
                    Return "aspx"
                Case GeneratedFileType.Component
                    Return "ascx"
                Case GeneratedFileType.PageSafeClass
                    Return "aspx." & code
                Case GeneratedFileType.ComponentSafeClass
                    Return "ascx." & code
                Case Else
                    Return code
            End Select
        End Function

#End Region

    End Class

End Namespace
