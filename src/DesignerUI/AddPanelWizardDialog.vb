Option Strict Off
Option Explicit On 
Imports GalvaVik.Designer
Imports GalvaVik.Designer.ComponentDefinitions
Imports GalvaVik.DesignerUI.Main
Namespace DesignerUI

Partial Friend Class AddPanelWizardDialog
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "
    ''' <summary>
    ''' The arguments are stored before InitializeComponent runs. KeyPreview lets the form see key
    ''' presses before its controls do.
    ''' </summary>
    Friend Sub New(ByVal curTreeView As ProjectTreeView, ByVal compDef As ComponentDefinition, ByVal insertPanelPosition As AddPanelWizardDialog.InsertPanelPosition, ByVal pnlName As String)
        MyBase.New()

        PanelTreeView = curTreeView
        ComponentDef = compDef
        Me.InsertPosition = insertPanelPosition
        Me.PanelName = pnlName

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        InitializePopupDialog()
        KeyPreview = True
        AddHandler Me.FormClosed, AddressOf AddPanelWizardDialog_FormClosed
        AddHandler Me.Load, AddressOf AddPanelWizardDialog_Load
    End Sub

#End Region

#Region "Wizard Members Information"

    Friend PanelTreeView As ProjectTreeView
    Friend ComponentDef As ComponentDefinition
    Friend PanelName As String
    Friend InsertPosition As AddPanelWizardDialog.InsertPanelPosition

    '----------------------------------------------------------------
    Friend Enum InsertPanelPosition As Integer
        AbovePanel = 0
        BelowPanel = 1
        None = 2
    End Enum

    Friend ReadOnly Property Controller() As AddPanelWizard
        '
        Get
            Return WizardControl
        End Get
        '
    End Property

    Friend WizardControl As AddPanelWizard

    ' A shared function used to create the AddPanel wizard dialog.
    ' It shows the dialog as modal.
    '----------------------------------------------------------------
    Friend Shared Sub ShowWizard(ByVal curTreeView As ProjectTreeView, ByVal compDef As ComponentDefinition, ByVal panelPosition As AddPanelWizardDialog.InsertPanelPosition, ByVal pnlName As String)
        Dim result As System.Windows.Forms.DialogResult
        Using wizardDlg As New AddPanelWizardDialog(curTreeView, compDef, panelPosition, pnlName)
            result = wizardDlg.ShowDialog()
        End Using
        ' A panel added shows in the page anew once the wizard has closed: while it is open the main
        ' window is disabled, and the page editor would leave its commands (Properties) off.
        Dim pageNode As TypedTreeNode = TryCast(curTreeView.SelectedNode, TypedTreeNode)
        If result = System.Windows.Forms.DialogResult.OK AndAlso Not IsNothing(pageNode) Then ContextManager.SetDesignerTreeNodeSelected(pageNode, True)
    End Sub

#End Region


    ' Instance that denotes the singleton AddPanel Wizard dialog box.
    ' ---------------------------------------------------------------
    Friend Shared CurrentDialog As AddPanelWizardDialog

    ''' <summary>
    ''' Returns CurrentDialog, which stays Nothing until something assigns it.
    ''' </summary>
    Friend Shared ReadOnly Property Instance() As AddPanelWizardDialog
        Get
            Return CurrentDialog
        End Get
    End Property

    ''' <summary>
    ''' Makes this dialog the current one and fills it with the wizard for the tree, definition,
    ''' panel and position it was opened with.
    ''' </summary>
    Private Sub InitializePopupDialog()
        CurrentDialog = Me
        WizardControl = New AddPanelWizard(PanelTreeView, ComponentDef, PanelName, InsertPosition)
        WizardHost.Embed(Me, WizardControl)
    End Sub

    ''' <summary>The wizard takes the focus once the dialog shows.</summary>
    Private Sub AddPanelWizardDialog_Load(ByVal sender As Object, ByVal e As EventArgs)
        WizardControl.Select()
    End Sub

    ''' <summary>A closed dialog is no longer the current one.</summary>
    Private Sub AddPanelWizardDialog_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs)
        If CurrentDialog Is Me Then CurrentDialog = Nothing
    End Sub

End Class


End Namespace
