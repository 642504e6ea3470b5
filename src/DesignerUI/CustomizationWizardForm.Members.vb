Option Strict Off

Imports GalvaVik.Designer
Imports GalvaVik.DesignerUI.Main

Namespace DesignerUI

Partial Friend Class CustomizationWizardDialog

    ''' <summary>The customization chosen on the selection step, Nothing until one is.</summary>
    Friend Customization As CodeCustomization
    ''' <summary>The code file the customization is inserted into.</summary>
    Friend SafeClassPath As String = ""
    ''' <summary>The code file of the tree node the wizard was opened on; SafeClassPath returns to it.</summary>
    Friend OriginalSafeClassPath As String = ""
    Friend TableName As String = ""
    Friend RecordControlName As String = ""
    Friend HtmlFilePath As String = ""
    ''' <summary>The tree node whose code file FindPagePropertiesSourcePageText found last.</summary>
    Friend TreeNodeToSelect As TreeNode

    Friend ReadOnly Property CurrentWizard() As CustomizationWizard
        Get
            Return WizardControl
        End Get
    End Property

    Friend Property ComponentDefinition() As GalvaVik.Designer.ComponentDefinitions.ComponentDefinition
        Get
            Return ComponentDefinitionRef
        End Get
        Set(ByVal value As GalvaVik.Designer.ComponentDefinitions.ComponentDefinition)
            ComponentDefinitionRef = value
        End Set
    End Property

    ''' <summary>The application explorer node selected when the wizard was opened.</summary>
    Friend Property CurrentNodeAtInvocation() As TypedTreeNode
        Get
            Return NodeSource
        End Get
        Set(ByVal value As TypedTreeNode)
            NodeSource = value
        End Set
    End Property

    ''' <summary>
    ''' The code of all the customization's fragments, one after another: each fragment's text as
    ''' the template holds it, or, with substituted, as PerformVariableSubstitutions left it.
    ''' </summary>
    Friend Shared Function CollectCodeFragments(ByVal customization As CodeCustomization, ByVal substituted As Boolean) As String
        Dim code As New System.Text.StringBuilder()
        For Each fragment As CodeFragment In customization.Customizations
            If code.Length > 0 Then
                code.Append(vbCrLf)
            End If
            If substituted AndAlso Not fragment.UpdatedCode Is Nothing Then
                code.Append(fragment.UpdatedCode)
            Else
                code.Append(fragment.ContentParam)
            End If
        Next
        Return code.ToString()
    End Function

    ''' <summary>This dialog becomes the shared Instance and holds a new wizard.</summary>
    Private Sub SetupWizard()
        Instance = Me
        WizardControl = New CustomizationWizard()
        ' The wizard is a form of its own, held here as a child window.
        WizardHost.Embed(Me, WizardControl)
    End Sub

    ''' <summary>
    ''' The wizard works on the explorer node selected when it opens: that node's Tag is its code
    ''' file, where a page customization goes.
    ''' </summary>
    Private Sub CustomizationWizardForm_Load(ByVal sender As Object, ByVal e As EventArgs)
        If MainForm.Instance Is Nothing Then Return
        Dim node As TypedTreeNode = TryCast(MainForm.Instance.objTreeView.SelectedNode, TypedTreeNode)
        CurrentNodeAtInvocation = node
        If Not node Is Nothing AndAlso Not node.Tag Is Nothing Then
            OriginalSafeClassPath = node.Tag.ToString()
            SafeClassPath = OriginalSafeClassPath
        End If
    End Sub

    Private Sub CustomizationWizardForm_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs)
        If Instance Is Me Then
            Instance = Nothing
        End If
    End Sub

    ''' <summary>F1 with no modifier opens the help topic of the current step.</summary>
    Private Sub CustomizationWizardForm_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        If e.KeyData = Keys.F1 AndAlso Not WizardControl Is Nothing AndAlso Not WizardControl.CurrentStep Is Nothing Then
            HelpLauncher.ShowHelpTopic(WizardControl.CurrentStep, BaseClasses.Utils.StringUtils.InvariantUCase(WizardControl.CurrentStep.Name))
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' On showing, the dialog takes the size and location the wizard saved when it last closed.
    ''' </summary>
    Private Sub CustomizationWizardForm_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs)
        If Not Me.Visible OrElse MainForm.Instance Is Nothing Then Return
        If Not MainForm.Instance.CustomizationWizardSize.IsEmpty Then
            Me.Size = MainForm.Instance.CustomizationWizardSize
            Me.StartPosition = FormStartPosition.Manual
            Me.Location = MainForm.Instance.CustomizationWizardLocation
        End If
    End Sub

End Class

End Namespace
