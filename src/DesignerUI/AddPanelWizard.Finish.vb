Imports System.ComponentModel
Imports System.IO
Imports GalvaVik.Designer
Imports GalvaVik.Designer.ComponentDefinitions

Namespace DesignerUI
  Partial Friend Class AddPanelWizard

    ''' <summary>
    ''' Finish: the steps are checked (the first that fails is shown), then the panel is added to
    ''' the page's files and the wizard closes; a panel that cannot be added keeps it open.
    ''' </summary>
    Protected Overrides Sub OnFinishClicked(ByVal e As EventArgs)
      Dim ce As New CancelEventArgs()
      ValidateInternal(ce)
      If ce.Cancel Then Return
      Try
        AddPanel()
      Catch ex As Exception
        DesignerUtilities2.ShowMessage(Me, "Add Panel", "The panel could not be added. " & ex.Message)
        Return
      End Try
      MyBase.OnFinishClicked(e)
    End Sub

    ''' <summary>
    ''' Adds the panel of the definition chosen to the page: its markup (the definition's template)
    ''' goes into the page's layout, at the end of its content, and the page's component
    ''' definition gets a compositor for it, named after its kind (ShowTablePanel1, ...).
    ''' </summary>
    Private Sub AddPanel()
      Dim definitionFile As FileInfo = CType(SelectionStep.SelectedPageNode.Tag, FileInfo)
      Dim kind As String = NameFormatter.ToIdentifier(SelectionStep.SelectedPageNode.Text)
      Dim layoutPath As String = Path.ChangeExtension(ComponentDef.GetCdfPath(), ".html")

      Dim props As New PanelProperties()
      props.PanelTemplateObj.FilePath = definitionFile.FullName
      Dim errorMessage As String = ""
      Dim panelHtml As String = New PanelBuilder(props, ComponentDef).GetPlaceHolderHTML(errorMessage)
      If errorMessage <> "" Then Throw New FileNotFoundException(errorMessage, definitionFile.FullName)

      Dim number As Integer = 1
      While ComponentDef.IsCompositorExisting(kind & "Panel" & number)
        number += 1
      End While
      Dim panelName As String = kind & "Panel" & number
      Dim panel As New ComponentAttributeGroup(panelName, SelectionStep.SelectedPageNode.Text)
      panel.CreateOrUpdateAttribute("Template", DesignerUtilities.GetPageDefinitionsPath("", definitionFile.Name).Substring(SharedUtils.GetCodePath().Length + 1))
      ComponentDef.AddCompositor(panelName, panel)

      File.WriteAllText(layoutPath, PanelBuilder.MergePanels(File.ReadAllText(layoutPath), panelHtml))
      ComponentDef.PrintToFile(ComponentDef.GetCdfPath())
    End Sub

  End Class
End Namespace
