' When the wizard reaches this step, the page definition file attached to the chosen tree node is
' loaded into a property table. The table is stored on the wizard as CurrentProperties and shown
' in the property grid. ConvertToYesNoTable rebuilds that table so Boolean options appear as
' Yes/No choices and Header and Footer collapse to their Layout settings.
Imports GalvaVik.Designer

Namespace DesignerUI
Partial Class PropertyPageEditor
    Inherits PageCreationBaseStep

    Friend Const ListSeparator As String = "#"
    Friend SelectedNames() As String = New String() {}

    Friend Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)

    End Sub

    ''' <summary>
    ''' The grid shows the options of the kind of page chosen, as its page definition file holds
    ''' them; a definition without options shows none.
    ''' </summary>
    Public Overrides Sub OnShowStep(ByVal e As TSWizards.ShowStepEventArgs)
        MyBase.OnShowStep(e)
        Dim pageWizard As PageCreationWizard = TryCast(Wizard, PageCreationWizard)
        If pageWizard Is Nothing OrElse IsNothing(pageWizard.SelectionStep.SelectedNode) Then Return
        Dim definitionFile As System.IO.FileInfo = TryCast(pageWizard.SelectionStep.SelectedNode.Tag, System.IO.FileInfo)
        ' Reset before loading, so a missing file or one that fails to parse as XML leaves an
        ' empty grid rather than the previous page's options.
        pageWizard.CurrentProperties = New PropertyTable()
        If Not definitionFile Is Nothing AndAlso definitionFile.Exists Then
            Try
                pageWizard.CurrentProperties = ConvertToYesNoTable(New PropertyTableHolder(definitionFile).Table)
            Catch ex As System.Xml.XmlException
                ' A definition that is a template, not a list of options.
            End Try
        End If
        PropertySheetField.SelectedObject = pageWizard.CurrentProperties
    End Sub

    Public Shared Function ConvertToYesNoTable(ByVal oRetTab As PropertyTable) As PropertyTable
        Dim oDisabledTable As New PropertyTable
        Dim oPS As PropertySpec

        For Each oPS In oRetTab.Properties

            ' Header and Footer are replaced by the Layout entry of their nested table, renamed to
            ' HeaderLayout or FooterLayout, so only that setting is listed.
            If oPS.Name = "Header" Or oPS.Name = "Footer" Then
                Dim strProp As String = oPS.Name
                oPS = (CType(oPS.Value, PropertyTable)("Layout"))
                oPS.Name = strProp & "Layout"
            End If
            ' Type.GetType returns Nothing for a type name it cannot resolve, so such entries are
            ' copied through unchanged.
            If System.Type.GetType(oPS.TypeName) Is GetType(Boolean) Then
                oPS.TypeName = GetType(YESNOEnum).FullName
                oPS.DefaultValue = PropertyTable.getYesNoValue(CType(oPS.Value, Boolean))
                oPS.Value = PropertyTable.getYesNoValue(CType(oPS.Value, Boolean))
                If oPS.Name = "HasSkipNavigationLink" Then
                    ' The app-wide SkipNavigationLink option, True when unset, sets the default,
                    ' and the value is Yes-side only when both the page's value and the option are
                    ' true; for example, page True with option False passes False to
                    ' getYesNoValue.
                    Dim bOption As Boolean = AppInfoSettings.Current.GetOptionBoolean("SkipNavigationLink", Nothing, True)
                    oPS.DefaultValue = PropertyTable.getYesNoValue(bOption)
                    oPS.Value = PropertyTable.getYesNoValue(CType(oPS.Value, Boolean) And bOption)
                End If
            End If
            oDisabledTable.Add(oPS)

        Next

        Return oDisabledTable
    End Function
End Class
End Namespace
