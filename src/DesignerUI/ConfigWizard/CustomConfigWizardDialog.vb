' A Windows Forms dialog that hosts the configuration wizard and holds the data the wizard works
' on: the configuration name, the code customization, the component definition, tree nodes, and
' the title, subtitle, status and footer texts. Each property is a plain wrapper over a Friend
' field, so setting either one changes the other. The constructor builds the designer layout, then
' the wizard, then turns on form-level key preview and hooks the key and visibility handlers.
#Region "Imports statements"

Imports System
Imports System.Configuration
Imports System.Drawing
Imports System.Windows.Forms
Imports TSWizards
Imports System.Resources
Imports BaseClasses.Data
Imports BaseClasses.Utils

Imports GalvaVik.Designer
Imports GalvaVik.Designer.ComponentDefinitions

#End Region

Namespace DesignerUI.ConfigWizard

''' <summary>
''' Dialog to hold the configuration Wizard.
''' </summary>
Partial Friend Class CustomConfigWizardDialog
    Inherits Form

    Friend WizardInstance As CustomConfigWizard
    ''' <summary>
    ''' Shared, so the single reference that Instance returns is common to all dialogs.
    ''' </summary>
    Friend Shared CurrentInstance As CustomConfigWizardDialog
    Friend ConfigNameValue As String
    Friend AppInfoValue As CodeCustomization
    Friend DefinitionValue As ComponentDefinition
    Friend ContentHostValue As TypedTreeNode
    Friend TitleText As String
    Friend SubtitleText As String
    ''' <summary>
    ''' Status and footer start as empty strings, while the title and subtitle start as Nothing.
    ''' </summary>
    Friend StatusText As String = ""
    Friend FooterText As String = ""
    Friend BottomPanelHolder As TypedTreeNode

    Friend Sub New()
        MyBase.New()

        Me.InitializeComponent()

        ' Runs after InitializeComponent, once the designer-created controls exist.
        Me.InitializeWizard()

        ' Lets the form's KeyDown handler see key presses before the focused child control does.
        Me.KeyPreview = True

        AddHandler Me.KeyDown, AddressOf Me.CustomConfigWizardDialog_KeyDown
        AddHandler Me.VisibleChanged, AddressOf Me.CustomConfigWizardDialog_VisibleChanged
    End Sub

    Friend ReadOnly Property Wizard() As CustomConfigWizard
        Get
            Return Me.WizardInstance
        End Get
    End Property

    Friend Shared ReadOnly Property Instance() As CustomConfigWizardDialog
        Get
            Return CurrentInstance
        End Get
    End Property

    Friend Property ConfigName() As String
        Get
            Return ConfigNameValue
        End Get
        Set(ByVal value As String)
            ConfigNameValue = value
        End Set
    End Property

    Friend Property AppInfo() As CodeCustomization
        Get
            Return AppInfoValue
        End Get
        Set(ByVal value As CodeCustomization)
            AppInfoValue = value
        End Set
    End Property

    Friend Property Definition() As ComponentDefinition
        Get
            Return DefinitionValue
        End Get
        Set(ByVal value As ComponentDefinition)
            DefinitionValue = value
        End Set
    End Property

    ''' <summary>
    ''' Read-only; it can change only through the ContentHostValue field.
    ''' </summary>
    Friend ReadOnly Property ContentHost() As TypedTreeNode
        Get
            Return Me.ContentHostValue
        End Get
    End Property

    Friend Property Title() As String
        Get
            Return TitleText
        End Get
        Set(ByVal value As String)
            TitleText = value
        End Set
    End Property

    Friend Property Subtitle() As String
        Get
            Return SubtitleText
        End Get
        Set(ByVal value As String)
            SubtitleText = value
        End Set
    End Property

    Friend Property Status() As String
        Get
            Return StatusText
        End Get
        Set(ByVal value As String)
            StatusText = value
        End Set
    End Property

    Friend Property Footer() As String
        Get
            Return FooterText
        End Get
        Set(ByVal value As String)
            FooterText = value
        End Set
    End Property

    Friend Property BottomPanel() As TypedTreeNode
        Get
            Return BottomPanelHolder
        End Get
        Set(ByVal value As TypedTreeNode)
            BottomPanelHolder = value
        End Set
    End Property

End Class

End Namespace
