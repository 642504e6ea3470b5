Imports System.Text

Namespace Designer.CodeGenerator

    ''' <summary>Reports a status message of a generation run.</summary>
    Friend Delegate Sub MessageHandler(ByVal sender As Object, ByVal e As StatusMessageEventArgs)

    Friend Class GenerationUtilities
        ''' <summary>Moves the progress of a generation run on by increment steps.</summary>
        Friend Delegate Sub ProgressIncrementHandler(ByVal increment As Integer)
    End Class

    ''' <summary>Names of generated files and classes.</summary>
    Friend Class GeneratedFileHelper

        Friend Enum GeneratedFileType
            Component
            ComponentGeneratedClass
            ComponentSafeClass
            Page
            PageGeneratedClass
            PageSafeClass
        End Enum

        ''' <summary>The application folder that holds the shared user controls (header, footer, menu, pagination).</summary>
        Friend Shared Function GetUserControlFolder() As String
            Return "Shared"
        End Function

        ''' <summary>"Orders" gives "orders".</summary>
        Friend Shared Function InvariantLCaseFirstLetter(ByVal name As String) As String
            If String.IsNullOrEmpty(name) Then Return name
            Return Char.ToLowerInvariant(name(0)) & name.Substring(1)
        End Function

        ''' <summary>A valid identifier: characters other than letters, digits and _ are dropped; a leading digit gets a _.</summary>
        Friend Shared Function NormalizeName(ByVal name As String) As String
            Dim result As New StringBuilder
            For Each c As Char In If(name, "")
                If Char.IsLetterOrDigit(c) OrElse c = "_"c Then result.Append(c)
            Next
            If result.Length > 0 AndAlso Char.IsDigit(result(0)) Then result.Insert(0, "_"c)
            Return result.ToString()
        End Function

        ''' <summary>"order details list" gives "OrderDetailsList".</summary>
        Friend Shared Function RemoveSpacesAndGetUCCSFromSentence(ByVal sentence As String) As String
            Dim result As New StringBuilder
            For Each word As String In If(sentence, "").Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
                result.Append(Char.ToUpperInvariant(word(0))).Append(word.Substring(1))
            Next
            Return result.ToString()
        End Function

        ''' <summary>The control ID for a component name ("Page Size" gives "PageSize").</summary>
        Friend Shared Function ToControlId(ByVal componentName As String) As String
            Return NormalizeName(RemoveSpacesAndGetUCCSFromSentence(componentName))
        End Function

    End Class

    ''' <summary>
    ''' Functions the code templates call (namespace urn:galvavik-designer:codegen): the control
    ''' class of a compositor type and the identifier of a component name.
    ''' </summary>
    Public Class XSLTCodeGenFunctions

        Friend Const NamespaceUri As String = "urn:galvavik-designer:codegen"

        Public Function ControlClass(ByVal componentType As String) As String
            Select Case If(componentType, "").ToUpperInvariant()
                Case "RECORD", "PANEL"
                    Return "System.Web.UI.WebControls.Panel"
                Case "TABLE", "REPORTTABLE", "ACTIONTABLE"
                    Return "System.Web.UI.WebControls.Repeater"
                Case "LABEL", "FIELDLABEL", "FIELDVALUE", "DISPLAYLABEL"
                    Return "System.Web.UI.WebControls.Label"
                Case "LITERAL", "TEXT", "HTML", "DISPLAYLITERAL"
                    Return "System.Web.UI.WebControls.Literal"
                Case "BUTTON", "PUSHBUTTON"
                    Return "System.Web.UI.WebControls.Button"
                Case "LINKBUTTON"
                    Return "System.Web.UI.WebControls.LinkButton"
                Case "IMAGEBUTTON"
                    Return "System.Web.UI.WebControls.ImageButton"
                Case "HYPERLINK", "DISPLAYHYPERLINK"
                    Return "System.Web.UI.WebControls.HyperLink"
                Case "IMAGE"
                    Return "System.Web.UI.WebControls.Image"
                Case "TEXTBOX", "FIELDFILTER", "DATEFILTER", "SEARCHFILTER"
                    Return "System.Web.UI.WebControls.TextBox"
                Case "SELECTION", "PAGINGCONTROL"
                    Return "System.Web.UI.WebControls.CheckBox"
                Case "CATEGORYFILTER", "SUBCATEGORYFILTER"
                    Return "System.Web.UI.WebControls.DropDownList"
            End Select
            Return "System.Web.UI.Control"
        End Function

        ''' <summary>The table access class generated for the table (NamingPolicy), e.g. "Customers" gives CustomersTable.</summary>
        Public Function TableClass(ByVal tableName As String) As String
            Return NamingPolicy.GetTableAccessClassName(tableName)
        End Function

        ''' <summary>The table access class of the application's roles table (the security wizard's); "" when it has none.</summary>
        Public Function RolesTableClass() As String
            Dim table As String = DesignerApplicationSettings.Current.RolesTable
            If String.IsNullOrEmpty(table) Then Return ""
            Return TableClass(table)
        End Function

        Public Function Identifier(ByVal componentName As String) As String
            Return GeneratedFileHelper.ToControlId(componentName)
        End Function

        ''' <summary>text with each " doubled, as a Visual Basic string or a C# verbatim string holds it.</summary>
        Public Function Quoted(ByVal text As String) As String
            Return text.Replace("""", """""")
        End Function

        ''' <summary>
        ''' The Init handler that hooks up the event bindings of the page or control (its Self's
        ''' EventBinding elements) in language (VB or CSharp); empty when it has none. A producer or
        ''' consumer named as the page (selfName) or its layout is the page itself.
        ''' </summary>
        Public Function EventHookup(ByVal bindings As System.Xml.XPath.XPathNodeIterator, ByVal selfName As String, ByVal language As String) As String
            Dim codeLang As System.Management.CodeLanguage = If(language = "VB", System.Management.CodeLanguage.VB, System.Management.CodeLanguage.CSharp)
            Dim pairs As New List(Of ComponentDefinitions.ComponentDefinitionTypes.ProducerConsumerPair)
            While bindings.MoveNext()
                pairs.Add(New ComponentDefinitions.ComponentDefinitionTypes.ProducerConsumerPair(Reference(bindings.Current.GetAttribute("Producer", ""), selfName, codeLang), Reference(bindings.Current.GetAttribute("Consumer", ""), selfName, codeLang)))
            End While
            If pairs.Count = 0 Then Return ""
            Using writer As New ImlCodeBehindWriter()
                writer.WriteLine()
                writer.Indent = 2
                writer.WriteEventHookupMethod("", "Me", pairs.ToArray(), codeLang)
                Return writer.InnerWriter.ToString()
            End Using
        End Function

        ' "OrdersTable.html" on the page OrdersTable gives Me (this); "Order Pager.Page Size" gives "OrderPager.PageSize".
        Private Function Reference(ByVal name As String, ByVal selfName As String, ByVal codeLang As System.Management.CodeLanguage) As String
            If String.Equals(name, selfName, StringComparison.OrdinalIgnoreCase) OrElse String.Equals(name, selfName & ".html", StringComparison.OrdinalIgnoreCase) Then
                Return If(codeLang = System.Management.CodeLanguage.VB, "Me", "this")
            End If
            Return String.Join(".", Array.ConvertAll(name.Split("."c), AddressOf Identifier))
        End Function

    End Class

End Namespace
