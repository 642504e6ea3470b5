Imports System.ComponentModel
Imports System.IO
Imports GalvaVik.Designer

Namespace DesignerUI
  Partial Friend Class PageCreationWizard

    ''' <summary>The layout (.html) of the page Finish wrote; "" until then.</summary>
    Friend CreatedLayoutPath As String = ""

    ''' <summary>
    ''' Finish: every step is checked (the first that fails is shown), then the page is written
    ''' into the application and the wizard closes; a page that cannot be written keeps it open.
    ''' </summary>
    Protected Overrides Sub OnFinishClicked(ByVal e As EventArgs)
      Dim ce As New CancelEventArgs()
      ValidateSteps(ce)
      If ce.Cancel Then Return
      Try
        CreatedLayoutPath = CreatePage()
      Catch ex As Exception
        DesignerUtilities2.ShowMessage(Me, "New Page", "The page could not be created. " & ex.Message)
        Return
      End Try
      MyBase.OnFinishClicked(e)
    End Sub

    ''' <summary>
    ''' Writes the page of the kind chosen for the table chosen (linked into the application when
    ''' it is not yet), as the Application Wizard writes the pages of a table: its layout and
    ''' component definition, in the folder given (the table's folder when none is), under the name
    ''' given. Returns the layout's path.
    ''' </summary>
    Private Function CreatePage() As String
      Dim tables As ConnectionSettingsControl = LocationStep.FieldGroupField.DatabaseGroupTableField
      If Not tables.IsSelectedTableLinked AndAlso Not tables.LinkSelectedTable(True) Then
        Throw New ApplicationException("The table " & tables.CurrentTable & " could not be read.")
      End If
      Dim tableDef As SchemaManagement.XmlTableDefinition = SchemaManagement.Common.SchemaMgr.GetCurrentlyLinkedTableDefinition(tables.CurrentServer, tables.CurrentDatabase, tables.CurrentTable)
      Dim kind As String = SelectionStep.SelectedPageName
      Dim folder As String = LocationStep.PageFolderBoxField.Text.Trim()
      If folder = "" Then folder = NameFormatter.ToIdentifier(tableDef.TableName)
      Dim page As PreDefinedPageProperties = PredefinedPageManger.CreatePage(SharedUtils.GetApplicationDirectory(), folder, tableDef.TableName, kind)
      page.DestinationLayoutPageName = Path.GetFileNameWithoutExtension(LocationStep.PageNameBoxField.Text.Trim())
      If LocationStep.AscxRadioButton.Checked Then page.PagePanelProps.PanelTemplateObj.PanelType = "UserControl"
      page.PanelProps.TablePropsList = AppWizardUtils.GetDefaultTableProps(tableDef, page.PanelProps.PanelTemplateObj, Nothing, True, Not kind.StartsWith("Show", StringComparison.OrdinalIgnoreCase), SchemaManagement.Common.SchemaMgr)
      Dim builder As New PreDefinedPageBuilder(page, False, Nothing)
      builder.Process()
      Return page.DestinationLaoutPageFullPath
    End Function

  End Class
End Namespace
