Imports BaseClasses.Utils

Namespace DesignerUI
    Partial Class SubstitutionEditorControl

        ''' <summary>
        ''' Shows the panel the table group needs and fills it: for a table group component, the
        ''' server, database, table and field lists; else the list of the templates and groups of
        ''' the component's markup (by their GEN:NAME).
        ''' </summary>
        Private Sub LoadTableGroupGrid()
            Dim showGroupTable As Boolean = Not ComponentGroupValue Is Nothing
            CorrectPanelForTableGroups(showGroupTable)
            If showGroupTable Then
                DatabaseTableFieldGroup1.StartPopulatingDBTblFldGrp()
                Return
            End If

            lbxSubstitutionValues.Items.Clear()
            If ConfigXmlNode Is Nothing OrElse NamespaceManagerValue Is Nothing Then Return
            For Each element As System.Xml.XmlNode In SelectNodeListByName(ConfigXmlNode, "", NamespaceManagerValue)
                If Not IsNotStructuralName(StringUtils.InvariantUCase(element.LocalName)) Then
                    Dim nameNode As System.Xml.XmlNode = element.SelectSingleNode("@" & NamespacePrefix & ":NAME", NamespaceManagerValue)
                    If Not nameNode Is Nothing Then
                        lbxSubstitutionValues.Items.Add(New System.Web.UI.WebControls.ListItem(nameNode.Value, nameNode.Value))
                    End If
                End If
            Next
        End Sub

    End Class
End Namespace
