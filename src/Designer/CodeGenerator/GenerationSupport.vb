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
        Friend Shared Function T(ByVal componentName As String) As String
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

        Public Function Identifier(ByVal componentName As String) As String
            Return GeneratedFileHelper.T(componentName)
        End Function

    End Class

End Namespace
