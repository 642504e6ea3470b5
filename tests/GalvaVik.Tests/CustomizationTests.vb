Imports System.IO
Imports System.Windows.Forms
Imports GalvaVik.Designer
Imports GalvaVik.DesignerUI
Imports GalvaVik.DesignerUI.Main

Public Class CustomizationTests

    <Fact>
    Public Sub FinishStepShowsTheCustomizedCodeInItsOwnReadOnlyEditor()
        Using finishStep As New FinishStep2()
            Dim editor As ActiproSoftware.SyntaxEditor.SyntaxEditor = finishStep.custFinishStepSyntaxEditor
            Assert.NotNull(editor)
            Assert.Same(finishStep, editor.Parent)
            Assert.True(editor.ReadOnly)
            ' Below the description and file name labels.
            Assert.True(editor.Top >= finishStep.lblFileName.Bottom)
        End Using
    End Sub

    ' Job 34: Customize > Code Customization Wizard pages Next to Finish and back, and Finish adds the
    ' shipped "Show a Message Box" customization to the open application's base page.
    <Fact>
    Public Sub WizardPagesToFinishAndAddsTheCustomizationToTheApplicationsCode()
        Dim app As String = Path.Combine(Path.GetTempPath(), "gvcust_" & Guid.NewGuid().ToString("N").Substring(0, 10))
        ' The open application: its Web.config and its base page, as a new 2.0 application has them.
        Dim basePage As String = Path.Combine(app, "App_Code", "Shared", "BaseApplicationPage.vb")
        Directory.CreateDirectory(Path.GetDirectoryName(basePage))
        File.WriteAllText(basePage, "Public Class BaseApplicationPage" & vbCrLf & "    Inherits System.Web.UI.Page" & vbCrLf & vbCrLf & "End Class" & vbCrLf)
        File.WriteAllText(Path.Combine(app, "Web.config"), "<configuration><appSettings /></configuration>")
        SessionState.Item("AppDirectory") = app
        AppInfoSettings.Current.SetOptionValue("FrameworkVersion", "2.0", Nothing)
        Try
            Using form As New MainForm(New String() {}), dialog As New CustomizationWizardDialog()
                dialog.Show()
                Dim wizard As CustomizationWizard = dialog.Wizard
                Dim press As Action(Of String) = Sub(name) CType(wizard.Controls.Find(name, True)(0), Button).PerformClick()
                Assert.Same(wizard._introductionStep, wizard.CurrentStep)
                press("next")
                Assert.Same(wizard._customizationSelectionStep, wizard.CurrentStep)
                Assert.Equal("Show a Message Box", Path.GetFileNameWithoutExtension(dialog.Customization.FilePath))
                press("next")
                Assert.Same(wizard._parameterSubsitutionStep, wizard.CurrentStep)
                press("back")
                Assert.Same(wizard._customizationSelectionStep, wizard.CurrentStep)
                press("next")
                press("next")
                Assert.Same(wizard._finishStep, wizard.CurrentStep)
                Assert.Contains("Public Sub ShowPageMessage", wizard._finishStep.custFinishStepSyntaxEditor.Text)
                press("finish")
                Assert.False(dialog.Visible)
            End Using
            Dim code As String = File.ReadAllText(basePage)
            Assert.Matches("(?s)Public Class BaseApplicationPage.*#Region ""Show a Message Box"".*Public Sub ShowPageMessage.*#End Region.*End Class", code)
        Finally
            SessionState.Remove("AppDirectory")
            Directory.Delete(app, True)
        End Try
    End Sub

    ' Job 35: Customize > Your Application's Code Documentation opens a tab whose tree holds the open
    ' application's classes and members under the layers of the shipped hierarchy files; a member
    ' shows its documentation.
    <Fact>
    Public Sub CodeDocumentationListsTheApplicationsClassesAndMembers()
        OnCodeTelescope("OrdersRecord.vb", "Public Class OrdersRecord" & vbCrLf & _
            "    ''' <summary>Ships the order.</summary>" & vbCrLf & "    Public Sub Ship()" & vbCrLf & "    End Sub" & vbCrLf & "End Class" & vbCrLf,
            Sub(telescope)
                Dim layer As TreeNode = telescope._navTree.Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = "Data Access Layer")
                Dim record As TreeNode = layer.Nodes(0).Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = "OrdersRecord")
                Assert.Equal("Ship", record.Nodes(0).Text)
                telescope._navTree.SelectedNode = record.Nodes(0)
                Assert.EndsWith("Ship: Ships the order.", telescope._browserLabel.Text)
                Assert.Equal("&Insert", telescope._insertBtn.Text)
            End Sub)
    End Sub

    ' Job 35 on a generated class: its documentation comment stands above its attribute line
    ' (<System.Serializable()> _), which does not hide it.
    <Fact>
    Public Sub CodeDocumentationOfAClassIsReadAboveItsAttributes()
        OnCodeTelescope("BaseCustomersRecord.vb", "''' <summary>" & vbCrLf & _
            "''' One row of the Customers table." & vbCrLf & "''' </summary>" & vbCrLf & "<System.Serializable()> _" & vbCrLf & _
            "Public Class BaseCustomersRecord" & vbCrLf & "End Class" & vbCrLf,
            Sub(telescope)
                Dim layer As TreeNode = telescope._navTree.Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = "Data Access Layer")
                telescope._navTree.SelectedNode = layer.Nodes(0).Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = "BaseCustomersRecord")
                Assert.EndsWith("BaseCustomersRecord: One row of the Customers table.", telescope._browserLabel.Text)
            End Sub)
    End Sub

    ' Customize > Your Application's Code Documentation on an application whose Business Layer
    ' folder holds the one code file; check looks at the tab it opens.
    Private Shared Sub OnCodeTelescope(ByVal fileName As String, ByVal code As String, ByVal check As Action(Of CodeTelescopeControl))
        Dim app As String = Path.Combine(Path.GetTempPath(), "gvtele_" & Guid.NewGuid().ToString("N").Substring(0, 10))
        Directory.CreateDirectory(Path.Combine(app, "App_Code", "Business Layer"))
        File.WriteAllText(Path.Combine(app, "App_Code", "Business Layer", fileName), code)
        SessionState.Item("AppDirectory") = app
        Try
            Using form As New MainForm(New String() {})
                form.Show()
                form.miCustomize_CodeTelescope.PerformClick()
                check(FindControls(Of CodeTelescopeControl)(form).Single())
            End Using
        Finally
            SessionState.Remove("AppDirectory")
            Directory.Delete(app, True)
        End Try
    End Sub

    Private Shared Function FindControls(Of T As Control)(ByVal parent As Control) As IEnumerable(Of T)
        Return parent.Controls.Cast(Of Control)().SelectMany(Function(c) If(TypeOf c Is T, New T() {CType(c, T)}, FindControls(Of T)(c)))
    End Function

End Class
