' Holds what the code customization dialog carries between wizard steps: the wizard control, the
' customization component and component definition, the chosen file, the control name, value and
' default text, two tree nodes and the tag text. Each item is a Friend field with a thin property
' over it. The constructor lays out the form, calls SetupWizard, then turns on key preview and
' attaches the form-level handlers. As a result, setup is finished before Load, KeyDown or
' VisibleChanged can run.
Option Strict On
Option Explicit On


Imports BaseClasses


Imports BaseClasses.Data

Namespace DesignerUI
Partial Friend Class CustomizationWizardDialog
    Inherits System.Windows.Forms.Form
    Friend WizardControl As CustomizationWizard
    ''' <summary>
    ''' Shared, so CurrentDialog gives one dialog for the whole process, and it is Nothing until
    ''' something assigns it.
    ''' </summary>
    Friend Shared Instance As CustomizationWizardDialog

    Friend DesignerComponentRef As GalvaVik.Designer.CodeCustomization
    Friend ComponentDefinitionRef As GalvaVik.Designer.ComponentDefinitions.ComponentDefinition

    Friend FieldsSource As TypedTreeNode

    Friend PageTitle As String
    ''' <summary>
    ''' Starts as Nothing, unlike the string fields below that start empty, so test for Nothing
    ''' before using it as text.
    ''' </summary>
    Friend SelectedFileName As String = Nothing
    Friend ControlName As String
    Friend ValueText As String = ""
    Friend DefaultValue As String = ""
    Friend NodeSource As TypedTreeNode
    Friend TagText As String = ""

    Friend Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' SetupWizard runs after InitializeComponent, so the form and its controls already exist.
        SetupWizard()
        ' Key presses reach the form's KeyDown handler before the focused control receives them.
        KeyPreview = True
        AddHandler Me.FormClosed, AddressOf Me.CustomizationWizardForm_FormClosed
        AddHandler Me.Load, AddressOf Me.CustomizationWizardForm_Load
        AddHandler Me.KeyDown, AddressOf Me.CustomizationWizardForm_KeyDown
        AddHandler Me.VisibleChanged, AddressOf Me.CustomizationWizardForm_VisibleChanged
    End Sub

    Friend ReadOnly Property Wizard() As CustomizationWizard
        Get
            Return WizardControl
        End Get
    End Property

    ''' <summary>
    ''' Shared access to the same Instance field, with no check that a dialog has been assigned.
    ''' </summary>
    Friend Shared ReadOnly Property CurrentDialog() As CustomizationWizardDialog
        Get
            Return Instance
        End Get
    End Property

    Friend Property DesignerComponent() As GalvaVik.Designer.CodeCustomization
        Get
            Return DesignerComponentRef
        End Get
        Set(ByVal value As GalvaVik.Designer.CodeCustomization)
            DesignerComponentRef = value
        End Set
    End Property

    Friend Property SelectedComponentDefinition() As GalvaVik.Designer.ComponentDefinitions.ComponentDefinition
        Get
            Return ComponentDefinitionRef
        End Get
        Set(ByVal value As GalvaVik.Designer.ComponentDefinitions.ComponentDefinition)
            ComponentDefinitionRef = value
        End Set
    End Property

    Friend ReadOnly Property FieldsNode() As TypedTreeNode
        Get
            Return FieldsSource
        End Get
    End Property

    Friend ReadOnly Property PageTitleText() As String
        Get
            Return PageTitle
        End Get
    End Property

    Friend Property SelectedFile() As String
        Get
            Return SelectedFileName
        End Get
        Set(ByVal value As String)
            SelectedFileName = value
        End Set
    End Property

    Friend Property ControlNameValue() As String
        Get
            Return ControlName
        End Get
        Set(ByVal value As String)
            ControlName = value
        End Set
    End Property

    Friend Property ValueTextValue() As String
        Get
            Return ValueText
        End Get
        Set(ByVal value As String)
            ValueText = value
        End Set
    End Property

    Friend Property DefaultValueText() As String
        Get
            Return DefaultValue
        End Get
        Set(ByVal value As String)
            DefaultValue = value
        End Set
    End Property

    Friend Property NodeFields() As TypedTreeNode
        Get
            Return NodeSource
        End Get
        Set(ByVal value As TypedTreeNode)
            NodeSource = value
        End Set
    End Property

    Friend Property TagValue() As String
        Get
            Return TagText
        End Get
        Set(ByVal value As String)
            TagText = value
        End Set
    End Property

End Class
End Namespace
