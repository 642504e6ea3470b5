Imports GalvaVik.Designer

Namespace DesignerUI.Main

Partial Friend Class MainForm

    ''' <summary>
    ''' The "Insert Standard UI" items list the theme templates. Their cache is dropped so the
    ''' items are read again from the theme folders the next time they are built.
    ''' </summary>
    Friend Sub RefreshTemplateUiItems()
        DesignTemplateHelper.ClearCaches()
    End Sub

    ''' <summary>
    ''' Help &gt; Deactivate: asks how to deactivate, then releases the licence on the activation
    ''' server. Only the online way has a request; after a successful deactivation the designer is
    ''' back in its no-licence state.
    ''' </summary>
    Private Sub OnDeactivateClick(ByVal sender As Object, ByVal e As EventArgs) Handles miHelp_DeActivate.Click
        Dim dialog As New ActivationDialog(ActivationDialog.DialogMode.Deactivate, Nothing)
        If dialog.ShowDialog(Me) <> DialogResult.Yes Then Return

        Dim result As Tools.ActivationResult
        Try
            result = Tools.Activation.DeactivateLicense(True)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, dialog.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End Try

        If result.Success Then
            MessageBox.Show(Me, result.Message, dialog.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Designer.Licensing.LicenseManager.RefreshLicense()
            ContextManager.SetNoValidLicense()
        Else
            MessageBox.Show(Me, result.Message, dialog.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub

    ''' <summary>
    ''' Build &gt; Generate Documentation: the open application's code comments are parsed into
    ''' bin\&lt;app&gt;.xml, then NDoc writes the help pages into the application folder. Progress
    ''' goes to the output area.
    ''' </summary>
    Private Sub OnGenerateDocumentationClick(ByVal sender As Object, ByVal e As EventArgs) Handles miBuild_GenerateDocumentation.Click
        Dim generator As New DocumentationGenerator()
        Dim recipient As New DocumentationMessageRecipient()
        Cursor.Current = Cursors.WaitCursor
        Try
            generator.ExtractVBComments(recipient)
            generator.Generate(recipient)
        Catch ex As Exception
            recipient.DisplayErrorMessage(ex.Message)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Build &gt; Generate Base Class Documentation: the same for the BaseClasses library the
    ''' designer ships (its sources in the install root's BaseClasses folder), written to
    ''' Help\BaseClassesDoc. Customize &gt; Base Classes Documentation opens the online pages.
    ''' </summary>
    Private Sub OnGenerateBaseClassDocumentationClick(ByVal sender As Object, ByVal e As EventArgs) Handles miBuild_GenerateBaseClassDocumentation.Click
        Dim generator As New DocumentationGenerator()
        Dim recipient As New DocumentationMessageRecipient()
        Dim baseClassesDirectory As String = DesignerUtilities.GetBaseClassesPath("", "")
        Cursor.Current = Cursors.WaitCursor
        Try
            ' Its sources declare their namespaces in full (it is compiled with no root namespace).
            generator.ExtractVBComments(baseClassesDirectory, "BaseClasses", "", recipient)
            generator.Generate(baseClassesDirectory, ApplicationProjectBuilder.GetProjectFileFormat().ToString(), "BaseClasses", _
                SharedUtils.GetDesignerPath("Help", "BaseClassesDoc"), recipient)
        Catch ex As Exception
            recipient.DisplayErrorMessage(ex.Message)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' View &gt; Layout Source: shows the layout source of the page being designed, at the
    ''' selected component.
    ''' </summary>
    Private Sub OnLayoutSourceClick(ByVal sender As Object, ByVal e As EventArgs) Handles miView_LayoutSource.Click
        If IsNothing(objWebBrowserControl.Editor) Then Return
        objWebBrowserControl.Editor.EditHTML()
    End Sub

    ''' <summary>
    ''' The page editor's Component Properties button does what Tools &gt; Properties does.
    ''' </summary>
    Private Sub OnComponentPropertiesButtonClick(ByVal sender As Object, ByVal e As EventArgs) Handles tbbComponentProperties.Click
        miTools_PageProperties.PerformClick()
    End Sub

    ''' <summary>
    ''' Deletes the components selected in the page being designed.
    ''' </summary>
    Private Sub OnDeleteButtonClick(ByVal sender As Object, ByVal e As EventArgs) Handles tbbDelete.Click
        If IsNothing(objWebBrowserControl.Editor) Then Return
        objWebBrowserControl.Editor.DeleteSelectedTags()
    End Sub

End Class

End Namespace
