Imports GalvaVik.Designer
Imports TSWizards

Namespace DesignerUI
  Partial Friend Class PageCreationDialog

    Friend PageBuilder As PageCreationWizard
    Friend Shared Instance As PageCreationDialog

    Friend LeftPanelDefinition As TypedTreeNode
    Friend RightPanelDefinition As TypedTreeNode

    Friend Sub New()

      MyBase.New()

      'This call is required by the Windows Form Designer.
      InitializeComponent()

      'Add any initialization after the InitializeComponent() call
      InitializeWizard()
      ' KeyPreview lets the form see key events before the focused control does.
      KeyPreview = True

      AddHandler FormClosed, AddressOf PageCreationDialog_FormClosed
      AddHandler Load, AddressOf PageCreationDialog_Load

    End Sub

#Region "Properties"

    Friend ReadOnly Property WizardController() As PageCreationWizard
      Get
        Return PageBuilder
      End Get
    End Property

    Friend Shared ReadOnly Property CurrentInstance() As PageCreationDialog
      Get
        Return Instance

      End Get

    End Property

    Friend ReadOnly Property PageBuilderWizardController() As TypedTreeNode
      Get
        Return LeftPanelDefinition
      End Get
    End Property

    Friend Property EditTableIndexWizardController() As TypedTreeNode
      Get
        Return RightPanelDefinition
      End Get
      Set(ByVal Value As TypedTreeNode)
        RightPanelDefinition = Value
      End Set
    End Property

#End Region

#Region "Methods"

    Friend Shared Shadows Sub ShowDialog()
      ' A new dialog is built on every call.
      Dim wizardDialog As New PageCreationDialog()

      ' The cast calls Form.ShowDialog; without it the call would bind to this Shared ShowDialog
      ' and recurse.
      DirectCast(wizardDialog, Form).ShowDialog()
      ' A page written shows in the Application Explorer, selected (open in the page editor); the
      ' Table or Record Panel Wizard opens on its panel when the Finish step's box is ticked, and
      ' its Finish saves the page.
      Dim layoutPath As String = wizardDialog.PageBuilder.CreatedLayoutPath
      If wizardDialog.DialogResult <> DialogResult.OK OrElse layoutPath = "" Then Return
      Dim tree As ProjectTreeView = Main.MainForm.Instance.objTreeView
      tree.RefreshTree()
      Dim pageNode As TypedTreeNode = tree.FindNodeByNodePath(ProjectTreeView.PresentationLayerName & "\" & layoutPath.Substring(SharedUtils.GetApplicationDirectory().Length).Trim("\"c, "/"c).Replace("/"c, "\"c))
      If Not IsNothing(pageNode) Then tree.SelectTreeNode(pageNode, True)
      If wizardDialog.PageBuilder.FinishStep.LaunchPanelCheckBox.Checked Then
        Dim editor As PageBuilder.HTMLEditor = Main.MainForm.Instance.objWebBrowserControl.PageEditor
        If editor.GetPageInfo().NumberOfRecords > 0 Then editor.SelectTag(editor.GetPageInfo().GetRecord(0).StartingID)
        If PageBuilderWizardDialog.ShowPanelWizard(editor, Main.MainForm.Instance) Then FileMenuHandler.Save()
      End If
    End Sub

#End Region

    ''' <summary>Makes this dialog the current instance and fills it with a new page wizard.</summary>
    Private Sub InitializeWizard()
      Instance = Me
      PageBuilder = New PageCreationWizard()
      WizardHost.Embed(Me, PageBuilder)
    End Sub

    ''' <summary>The wizard takes the focus once the dialog shows.</summary>
    Private Sub PageCreationDialog_Load(ByVal sender As Object, ByVal e As EventArgs)
      PageBuilder.Select()
    End Sub

    ''' <summary>A closed dialog is no longer the current instance.</summary>
    Private Sub PageCreationDialog_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs)
      If Instance Is Me Then Instance = Nothing
    End Sub

  End Class

End Namespace
