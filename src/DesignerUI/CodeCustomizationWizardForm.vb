' Drives a wizard form, built on CodeEditorStep, for choosing and editing code customizations. On
' load it sets up template properties, builds the tree, prepares the syntax editor and then shows
' an info page in the embedded browser. The integer fields are tree image indices.
' GetTypeImageIndex picks one of them for each customization type name. A toolbar button toggles
' the tree.
Option Strict On
Option Explicit On 

Imports GalvaVik.Designer

Namespace DesignerUI

Partial Friend Class CodeCustomizationWizardForm
    Inherits CodeEditorStep

#Region "required"
    Friend IsReady As Boolean = True
    Friend StatusLabel As System.Windows.Forms.Label
    Friend IsModified As Boolean = False
    Friend IsTreeLoading As Boolean = False
    ''' <summary>
    ''' PageType through BasePageType are image indices used by GetTypeImageIndex; each is 0 until
    ''' it is assigned.
    ''' </summary>
    Friend PageType As Integer
    Friend SelectionIndex As Integer
    Friend TableControlType As Integer
    Friend RecordControlType As Integer

    Private WithEvents BrowserControl As AxSHDocVw.AxWebBrowser
    Friend Const WizardTitle As String = "Code Customization Wizard"
    Friend TreeImages As ImageList
    Friend TitleText As String
    Friend DataAccessClassType As Integer
    Friend ConstructorType As Integer
    Friend ItemCount As Integer
    Friend PageList As Collections.ArrayList
    Friend RecordClassType As Integer
    Friend InstructionsOnlyType As Integer
    Friend SqlAccessClassType As Integer
    Friend SignInControlType As Integer
    Friend BasePageType As Integer

#End Region

#Region "Init"

    Friend Sub New()
        MyBase.New()
        Me.InitializeComponent()
    End Sub

#End Region

#Region "Initialization"

    '------------------------------------------------------------------------
    '	dialog has loaded, initialize the mshtml control to display instructions
    '------------------------------------------------------------------------
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)
        ' These steps run after the base OnLoad has raised the Load event, and in the order shown:
        ' template properties, tree, syntax editor, info page.
        SetupTemplateProperties()

        LoadTree()

        SetupSyntaxEditor()

        'load the webbrowser to show an info page
        LoadInfoBrowser(Nothing)
    End Sub
#End Region

#Region "Syntax Editor "
    ''' <summary>
    ''' Has no storage of its own; it reads and writes TitleText.
    ''' </summary>
    Friend Property InsertType() As String
        Get
            Return TitleText
        End Get
        Set(ByVal value As String)
            TitleText = value
        End Set
    End Property
#End Region

#Region "Tree Manipulation "
    ''' <summary>
    ''' Picks the image index by matching CustomizationType against fixed names. The four
    ''' CSharp…Constructor names share ConstructorType, so "CSharpTableControlConstructor" gives
    ''' ConstructorType.
    ''' </summary>
    Private Function GetTypeImageIndex(ByVal loader As CodeCustomization) As Integer
        Dim typeName As String = loader.CustomizationType
        Select Case typeName
            Case "Page"
                Return PageType
            Case "RecordControl"
                Return RecordControlType
            Case "TableControl"
                Return TableControlType
            Case "DataAccessClass"
                Return DataAccessClassType
            Case "SQLAccessClass"
                Return SqlAccessClassType
            Case "BasePage"
                Return BasePageType
            Case "SignInControl"
                Return SignInControlType
            Case "InstructionsOnly"
                Return InstructionsOnlyType
            Case "CSharpPageConstructor"
                Return ConstructorType
            Case "CSharpTableControlConstructor"
                Return ConstructorType
            Case "CSharpRecordControlConstructor"
                Return ConstructorType
            Case "RecordClass"
                Return RecordClassType
            Case "CSharpRecordClassConstructor"
                Return ConstructorType
        End Select
        ' Any name not listed falls back to the page image.
        Return PageType
    End Function
#End Region

#Region "Navigation"
    ''' <summary>
    ''' The click only delegates to ToggleTree; the form keeps no toggle state here.
    ''' </summary>
    Private Sub ToggleTreeButtonControl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToggleTreeButtonControl.Click
        ToggleTree()
    End Sub
#End Region

End Class
End Namespace
