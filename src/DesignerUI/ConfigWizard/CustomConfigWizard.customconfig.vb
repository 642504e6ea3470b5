Imports BaseClasses.Utils
Imports GalvaVik.Designer
Imports GalvaVik.Designer.ComponentDefinitions
Imports GalvaVik.DesignerUI.Main

Namespace DesignerUI.ConfigWizard

Partial Friend Class CustomConfigWizard

    Friend HtmlEditorValue As PageBuilder.HTMLEditor

    ''' <summary>
    ''' The page editor the configured control sits in: the one set here, else the editor of the
    ''' page open in the main window.
    ''' </summary>
    Friend Property HTMLEditor() As PageBuilder.HTMLEditor
        Get
            If HtmlEditorValue Is Nothing AndAlso Not MainForm.Instance Is Nothing AndAlso Not MainForm.Instance.objWebBrowserControl Is Nothing Then
                Return MainForm.Instance.objWebBrowserControl.PageEditor
            End If
            Return HtmlEditorValue
        End Get
        Set(ByVal value As PageBuilder.HTMLEditor)
            HtmlEditorValue = value
        End Set
    End Property

    ''' <summary>
    ''' The table the user bound to the customization's first TableName variable (the value of its
    ''' binding), or Nothing when there is no such variable or it has no value yet.
    ''' </summary>
    Friend Function InferTableNameFromVariables() As String
        Dim customization As CodeCustomization = CustomConfigWizardDialog.Instance.CustomConfig
        For Each substitution As CodeSubstitution In customization.Substitutions
            If StringUtils.InvariantLCase(substitution.TypeParam) = StringUtils.InvariantLCase("TableName") Then
                Dim binding As Object = customization.UserBindings(New TypeNameHashkey(substitution.TypeParam, substitution.NameParam))
                If TypeOf binding Is SubstitutionVariableInformation Then
                    Return CType(binding, SubstitutionVariableInformation).SubstitutionValue
                End If
                Return CStr(binding)
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' The code file (the Tag) of the node named subNodeText below the Application Explorer node
    ''' at treeNodeText; the node found becomes the dialog's TreeNodeToSelect. "" when there is no
    ''' such node.
    ''' </summary>
    Friend Shared Function FindPagePropertiesSourcePageText(ByVal treeNodeText As String, ByVal subNodeText As String) As String
        Dim searchNode As TypedTreeNode = MainForm.Instance.objTreeView.FindNodeByNodePath(treeNodeText)
        If searchNode Is Nothing Then Return ""
        Dim pageNode As TypedTreeNode = TryCast(searchNode.FindNodeByKey(subNodeText, True), TypedTreeNode)
        If pageNode Is Nothing OrElse pageNode.Tag Is Nothing Then Return ""
        CustomConfigWizardDialog.Instance.TreeNodeToSelect = pageNode
        Return pageNode.Tag.ToString()
    End Function

End Class

End Namespace
