' A dialog that sets a field's initial value through seven radio choices. It keeps VB and C#
' expression text for the current date, the date and time, the logged-in user ID and query-string
' lookups. Both constructors lay out the controls and then attach the same seven click handlers.
' The constructor that takes a node also passes "FieldValue" to the base class and loads the node
' before any handler is attached.
Option Strict On
Option Explicit On

Imports System.Windows.Forms


Imports BaseClasses.Utils
Imports BaseClasses.Data


Imports GalvaVik.DesignerUI.HelpLauncher
Imports GalvaVik.Designer
Namespace DesignerUI
Partial Friend Class InitialValueDialog
    Inherits TagBinderBase

#Region "Constants"
    Friend Const TextKeyword As String = "Text"
    Friend Const TodaysDateShortExpression As String = "DateTime.Now.ToShortDateString()"
    Friend Const NowStringExpression As String = "DateTime.Now.ToString()"
    Friend Const VbUserIdExpression As String = "CType(Me.Page, BaseClasses.Web.UI.BasePage).SystemUtils.GetUserID()"
    Friend Const CsUserIdExpression As String = "((BaseClasses.Web.UI.BasePage)this.Page).SystemUtils.GetUserID()"
    ''' <summary>
    ''' Prefix, parameter name and suffix join into a lookup. For the name id, VB gives
    ''' Me.Page.Request.QueryString("id") and C# gives this.Page.Request.QueryString["id"].
    ''' </summary>
    Friend Const VbQueryStringPrefix As String = "Me.Page.Request.QueryString("""
    Friend Const VbQueryStringSuffix As String = """)"
    Friend Const CsQueryStringPrefix As String = "this.Page.Request.QueryString["""
    Friend Const CsQueryStringSuffix As String = """]"


#End Region

    Friend Sub New()
        InitializeComponent()
        AddHandler rbtnNoSpecialValue.Click, AddressOf rbtnNoSpecialValue_Click
        AddHandler rbtnTodaysDate.Click, AddressOf rbtnTodaysDate_Click
        AddHandler rbtnLoggedInUserID.Click, AddressOf rbtnLoggedInUserID_Click
        AddHandler rbtnURLParam.Click, AddressOf rbtnURLParam_Click
        AddHandler rbtnCustomFunction.Click, AddressOf rbtnCustomFunction_Click
        AddHandler rbtnConstant.Click, AddressOf rbtnConstant_Click
        AddHandler rbtnTodaysDateOnly.Click, AddressOf rbtnTodaysDateOnly_Click
    End Sub

    ''' <summary>
    ''' InitializeComponent runs before LoadNode, so the dialog's controls exist while the node is
    ''' loaded.
    ''' </summary>
    Friend Sub New(ByVal node As MarkupTreeNode, ByVal definition As GalvaVik.Designer.ComponentDefinitions.ComponentDefinition)
        MyBase.New(node, definition, "FieldValue")
        InitializeComponent()
        LoadNode(node)
        AddHandler rbtnNoSpecialValue.Click, AddressOf rbtnNoSpecialValue_Click
        AddHandler rbtnTodaysDate.Click, AddressOf rbtnTodaysDate_Click
        AddHandler rbtnLoggedInUserID.Click, AddressOf rbtnLoggedInUserID_Click
        AddHandler rbtnURLParam.Click, AddressOf rbtnURLParam_Click
        AddHandler rbtnCustomFunction.Click, AddressOf rbtnCustomFunction_Click
        AddHandler rbtnConstant.Click, AddressOf rbtnConstant_Click
        AddHandler rbtnTodaysDateOnly.Click, AddressOf rbtnTodaysDateOnly_Click
    End Sub


#Region "Utilities"

    ''' <summary>
    ''' Returns s exactly as given; no quotes are added.
    ''' </summary>
    Private Function AddQuotes(ByVal s As String) As String
        Return s
    End Function

    ''' <summary>
    ''' Always returns value; other is never read.
    ''' </summary>
    Friend Shared Function ReturnFirstArgument(ByVal value As String, ByVal other As String) As String
        Return value
    End Function

#End Region


    ' ************************************************************************
    Private Sub pbxCustomFunctionHelp_Click(sender As Object, e As EventArgs) Handles pbxCustomFunctionHelp.Click
        ' Each help icon opens a fixed topic name: CustomFunctions here, and UsingURLParameters
        ' for the query-string icon.
        HelpLauncher.ShowHelpTopic(Me, "CustomFunctions")
    End Sub

    ' ************************************************************************
    Private Sub pbxURLQueryStringHelp_Click(sender As Object, e As EventArgs) Handles pbxURLQueryStringHelp.Click
        HelpLauncher.ShowHelpTopic(Me, "UsingURLParameters")
    End Sub

End Class
End Namespace
