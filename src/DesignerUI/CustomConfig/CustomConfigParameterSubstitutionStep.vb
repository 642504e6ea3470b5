' A wizard step that has the user choose a value for each substitution variable of a code
' customization, and stores each choice in a shared Hashtable keyed by variable type and name.
' OnShowStep lists the variables that apply, and selecting one in lstSubstitutions runs
' lstSubstitutions_SelectedIndexChanged. That handler shows exactly one value surface and fills it
' from the component definition, the parsed page markup, the database combos, the project files or
' the resource set. It then restores any earlier choice. Every value surface reports through
' UpdateSubsitutionBindings, which writes the binding, mirrors it into a MainForm cache that
' outlives this step, and enables Finish once every listed variable is bound. OnValidateStep
' refuses to leave the step until the binding count reaches the number of listed variables, and
' then picks the target source file path.
Option Explicit On

Imports GalvaVik.Designer
Imports GalvaVik.Designer.ComponentDefinitions
Imports BaseClasses.Utils
Imports BaseClasses.Utils.StringUtils
Imports GalvaVik.DesignerUI.Main
Imports System.ComponentModel
Imports GalvaVik.DesignerUI.CustomConfig
Imports GalvaVik.DesignerUI.ConfigWizard
Imports GalvaVik.Designer.ImlParser
Imports System.Xml
Imports System.Web.UI.WebControls

Namespace DesignerUI.CustomConfig
    Partial Public Class CustomConfigParameterSubstitutionStep
        ''' <summary>
        ''' Placeholder entry placed first in cmbParentControl and cmbChildControl; handlers compare
        ''' against it to tell "nothing chosen" from a real control name.
        ''' </summary>
        Const PLEASE_SELECT_STRING As String = "<Please Select>"
        Const lblBrowseFileText As String = "will be copied to"
        ''' <summary>
        ''' Sentinel value given to the "There are no ... on this page" list entry;
        ''' UpdateSubsitutionBindings skips list items with this value, so the message can never
        ''' become a binding.
        ''' </summary>
        Const INVALID_VALUE = "Invalid"
        ' Variables used for populating element control

        Dim _codeUpdated As Boolean = False

        ''' <summary>
        ''' Customization being configured, taken from the wizard dialog in OnLoad; its
        ''' UserBindings, Substitutions, NumUserSubs and SelectedFiles2 are read and written
        ''' throughout the step.
        ''' </summary>
        Private _currentCustomConfig As CodeCustomization
        ''' <summary>
        ''' Bindings from TypeNameHashkey(type, name) to the chosen value. A value is a plain string
        ''' for list, text and combo choices, a SubstitutionVariableInformation for TableName and
        ''' FieldName variables, or the lblSelectedFile.Tag for files. The table is the same object
        ''' as _currentCustomConfig.UserBindings.
        ''' </summary>
        Private _substitutionBindings As Hashtable

        ''' <summary>
        ''' Compositor for the wizard's RecordControlName, set by SetRecordTableCompositor and used
        ''' by GetRecordTableControlClass to preselect a class name.
        ''' </summary>
        Private _recordTableControlClassName As ComponentAttributeGroup
        Private _XmlSerializer As IsdXmlSerializer

        ''' <summary>
        ''' Prefix bound to the serializer's namespace URI in InitializeHtmlRootNode; every XPath
        ''' built in this class qualifies element and attribute names with it.
        ''' </summary>
        Public Const ImlNameSpace As String = "GEN"
        ''' <summary>
        ''' Root of the XML built from the parsed page file by InitializeHtmlRootNode; the control,
        ''' filter and record/table lists search beneath it.
        ''' </summary>
        Public finalRootElement As XmlNode


        ''' <summary>
        ''' Exposes the shared bindings table; OnLoad and OnShowStep set it to the customization's
        ''' UserBindings so both names refer to one Hashtable.
        ''' </summary>
        Public Property SubstitutionBindings() As Hashtable
            Get
                Return _substitutionBindings
            End Get

            Set(ByVal Value As Hashtable)
                Me._substitutionBindings = Value
            End Set
        End Property

        Public Property RecordTableControl() As ComponentAttributeGroup
            Get
                Return Me._recordTableControlClassName
            End Get
            Set(ByVal Value As ComponentAttributeGroup)
                Me._recordTableControlClassName = Value
            End Set
        End Property

        Private Property XmlSerializer() As IsdXmlSerializer
            Get
                Return Me._XmlSerializer
            End Get
            Set(ByVal Value As IsdXmlSerializer)
                Me._XmlSerializer = Value
            End Set
        End Property

        Private Property NameSpaceMgr() As XmlNamespaceManager
            Get
                Return Me._NameSpaceMgr
            End Get
            Set(ByVal Value As XmlNamespaceManager)
                Me._NameSpaceMgr = Value
            End Set
        End Property

        Private _NameSpaceMgr As XmlNamespaceManager

        ''' <summary>
        ''' Refreshes RecordTableControl only when the wizard names a record control and the
        ''' component definition has a compositor for it; otherwise the previous value is kept.
        ''' </summary>
        Private Sub SetRecordTableCompositor()
            If CustomConfigWizardDialog.Instance.RecordControlName <> "" Then
                If CustomConfigWizardDialog.Instance.ComponentDefinition.IsCompositorExisting(CustomConfigWizardDialog.Instance.RecordControlName) Then
                    Dim rtCompositor As ComponentAttributeGroup = CustomConfigWizardDialog.Instance.ComponentDefinition.GetCompositor(CustomConfigWizardDialog.Instance.RecordControlName)
                    RecordTableControl = rtCompositor
                End If
            End If
        End Sub


        ''' <summary>
        ''' Works out which class name should be preselected in the record/table class list. A
        ''' compositor of Type "Record" always yields its control class name. Any other compositor
        ''' yields the item-template record control id when a record control class is wanted, and
        ''' the control class name otherwise. With no compositor the result is "", which
        ''' FindItemWithValue turns into index -1, so nothing is selected.
        ''' </summary>
        Private Function GetRecordTableControlClass(ByVal isRecordControl As Boolean) As String
            If RecordTableControl IsNot Nothing Then
                If RecordTableControl.GetAttribute("Type") = "Record" Then
                    Return NamingPolicy.GetControlClassName(CustomConfigWizardDialog.Instance.RecordControlName)
                ElseIf isRecordControl Then
                    Return NamingPolicy.GetItemTemplateRecordControlId(CustomConfigWizardDialog.Instance.RecordControlName)
                Else
                    Return NamingPolicy.GetControlClassName(CustomConfigWizardDialog.Instance.RecordControlName)
                End If
            End If
            Return ""
        End Function
        ''' <summary>
        ''' Builds the designer-generated controls and then subscribes the resource combo's change
        ''' handler, so picking a resource always clears the free-text field.
        ''' </summary>
        Public Sub New()

            'This call is required by the Windows Form Designer.
            InitializeComponent()
            MonitorResourceChanged()
            'Add any initialization after the InitializeComponent() call


        End Sub

#Region "Variables Revamp Code"

        ''' <summary>
        ''' Restores the server, database and table combos from the first TableName binding found.
        ''' Each level is selected only when the level above reports a non-negative result, so a
        ''' missing server leaves the database and table untouched. The loop exits after the first
        ''' TableName entry whether or not its selections succeed, so a second TableName binding is
        ''' never used here.
        ''' </summary>
        Private Sub PreSelectSvrDBTbl()
            For Each key As TypeNameHashkey In SubstitutionBindings.Keys
                If TypeOf (SubstitutionBindings(key)) Is SubstitutionVariableInformation Then
                    Dim substitutionInfo As SubstitutionVariableInformation = CType(SubstitutionBindings(key), SubstitutionVariableInformation)
                    If (InvariantUCase(substitutionInfo.SubstitutionType).Equals(InvariantUCase("TableName"))) Then 'If the substitution type required for the Tag is of table name type
                        Dim server As String = substitutionInfo.ServerName
                        Dim database As String = substitutionInfo.DatabaseName
                        Dim table As String = substitutionInfo.TableName

                        If server <> "" Then
                            If (Me.DatabaseTableFieldGroup1.DatabaseGroupTableField.SelectServer(server, True) >= 0) Then
                                If (Me.DatabaseTableFieldGroup1.DatabaseGroupTableField.SelectDatabase(database, True) >= 0) Then
                                    Me.DatabaseTableFieldGroup1.DatabaseGroupTableField.SelectTable(table, False)
                                End If
                            End If
                        End If
                        Exit Sub
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Hooks the server, database, table and field combos of the embedded selector. OnLoad
        ''' calls this after PreSelectSvrDBTbl, so the selections made while pre-selecting do not
        ''' run these handlers and cannot remove bindings.
        ''' </summary>
        Private Sub CustomizeDBTableFieldGrp()
            AddHandler Me.DatabaseTableFieldGroup1.DatabaseGroupTableField.cmbServers.SelectedIndexChanged, AddressOf Me.On_CmbSvr_SelectedIndexChanged
            AddHandler Me.DatabaseTableFieldGroup1.DatabaseGroupTableField.cmbDatabase.SelectedIndexChanged, AddressOf Me.On_CmbDB_SelectedIndexChanged
            AddHandler Me.DatabaseTableFieldGroup1.DatabaseGroupTableField.cmbTable.SelectedIndexChanged, AddressOf Me.On_CmbTable_SelectedIndexChanged
            AddHandler Me.DatabaseTableFieldGroup1.FieldSelectorComboBoxField.SelectedIndexChanged, AddressOf Me.On_CmbField_SelectedIndexChanged
        End Sub

        Private Sub ResetSubstitutionStepProperties()
            Me.CheckIfTableIsLinked = False
        End Sub

        ''' <summary>
        ''' Choosing the database placeholder, or clearing the selection, drops the binding of the
        ''' variable currently selected in lstSubstitutions, because a table or field without a
        ''' database is incomplete.
        ''' </summary>
        Private Sub On_CmbDB_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
            Dim cmbDBRichItem As RichListItem = CType(Me.DatabaseTableFieldGroup1.DatabaseGroupTableField.cmbDatabase.SelectedItem, RichListItem)
            If (Not IsNothing(cmbDBRichItem)) Then
                If (InvariantUCase(cmbDBRichItem.Value).Equals(InvariantUCase("<Please select a database>"))) Then
                    RemoveFromSubstitution(GetCurrentKey())
                End If
            Else
                RemoveFromSubstitution(GetCurrentKey())
            End If
        End Sub

        ''' <summary>
        ''' Mirrors the database handler one level up: the server placeholder or an empty selection
        ''' removes the current variable's binding.
        ''' </summary>
        Private Sub On_CmbSvr_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
            Dim cmbSrvRichItem As RichListItem = CType(Me.DatabaseTableFieldGroup1.DatabaseGroupTableField.cmbServers.SelectedItem, RichListItem)
            If (Not IsNothing(cmbSrvRichItem)) Then
                If (InvariantUCase(cmbSrvRichItem.Value).Equals(InvariantUCase("<Please select a server>"))) Then
                    RemoveFromSubstitution(GetCurrentKey())
                End If
            Else
                RemoveFromSubstitution(GetCurrentKey())
            End If
        End Sub

        ''' <summary>
        ''' For a TableName variable, any non-null table choice goes to UpdateSubsitutionBindings,
        ''' which itself removes the binding when a placeholder is among the server, database or
        ''' table choices. For other variable types only the removal cases are handled here. The
        ''' field combo's handler covers FieldName.
        ''' </summary>
        Private Sub On_CmbTable_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
            Dim substitution As CodeSubstitution = GetCurrentSubstitution()

            If (substitution.TypeParam = "TableName") Then
                Dim cmbTblRichItem As RichListItem = CType(Me.DatabaseTableFieldGroup1.DatabaseGroupTableField.cmbTable.SelectedItem, RichListItem)
                If (Not IsNothing(cmbTblRichItem)) Then
                    UpdateSubsitutionBindings(Me.DatabaseTableFieldGroup1.DatabaseGroupTableField.cmbTable, GetCurrentSubstitution())
                End If
            Else
                Dim cmbTblRichItem As RichListItem = CType(Me.DatabaseTableFieldGroup1.DatabaseGroupTableField.cmbTable.SelectedItem, RichListItem)
                If (Not IsNothing(cmbTblRichItem)) Then
                    If (InvariantUCase(cmbTblRichItem.Value).Equals(InvariantUCase("<Please select a table>"))) Then
                        RemoveFromSubstitution(GetCurrentKey())
                    End If
                Else
                    RemoveFromSubstitution(GetCurrentKey())
                End If
            End If
        End Sub

        ''' <summary>
        ''' Removal is guarded with ContainsKey so a key that was never bound is ignored.
        ''' </summary>
        Private Sub RemoveFromSubstitution(ByVal key As TypeNameHashkey)
            If SubstitutionBindings.ContainsKey(key) Then
                SubstitutionBindings.Remove(key)
            End If
        End Sub

        ''' <summary>
        ''' Only FieldName variables are bound from the field combo; a null selection is ignored
        ''' rather than removing the binding.
        ''' </summary>
        Private Sub On_CmbField_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
            Dim substitution As CodeSubstitution = GetCurrentSubstitution()

            If (substitution.TypeParam = "FieldName") Then
                Dim cmbFieldsRichItem As RichListItem = CType(Me.DatabaseTableFieldGroup1.FieldSelectorComboBoxField.SelectedItem, RichListItem)
                If (Not IsNothing(cmbFieldsRichItem) AndAlso Not InvariantUCase(cmbFieldsRichItem.Value).Equals("<Please select a field>")) Then
                    UpdateSubsitutionBindings(Me.DatabaseTableFieldGroup1.FieldSelectorComboBoxField, GetCurrentSubstitution())
                End If
            End If
        End Sub

        ''' <summary>
        ''' Prepares the database selector for a TableName variable. It binds the current table when
        ''' the variable has no binding yet, or when the stored binding has no Connection. An
        ''' existing binding that has a connection is left as it is. It then hides the field row,
        ''' sets the info tips and enables the server/database/table group so the table can be
        ''' changed.
        ''' </summary>
        Private Sub TableNameSelected(ByVal tableInfo As String, ByVal additionalDesc As String)
            Dim cmbTblRichItem As RichListItem = CType(Me.DatabaseTableFieldGroup1.DatabaseGroupTableField.cmbTable.SelectedItem, RichListItem)
            ' True when nothing is bound yet for this variable, despite the variable's name.
            Dim currentTable As Boolean = IsNothing(SubstitutionBindings(GetCurrentKey()))
            If (currentTable = True) Then
                If (Not IsNothing(cmbTblRichItem) AndAlso Not InvariantUCase(cmbTblRichItem.Value).Equals(InvariantUCase("<Please select a table>"))) Then
                    UpdateSubsitutionBindings(Me.DatabaseTableFieldGroup1.DatabaseGroupTableField.cmbTable, GetCurrentSubstitution())
                End If
            ElseIf IsNothing(CType(SubstitutionBindings(GetCurrentKey()), SubstitutionVariableInformation).Connection) Then
                If (Not IsNothing(cmbTblRichItem) AndAlso Not InvariantUCase(cmbTblRichItem.Value).Equals(InvariantUCase("<Please select a table>"))) Then
                    UpdateSubsitutionBindings(Me.DatabaseTableFieldGroup1.DatabaseGroupTableField.cmbTable, GetCurrentSubstitution())
                End If
            End If
            Me.DatabaseTableFieldGroup1.FieldLabelField.Visible = False
            Me.DatabaseTableFieldGroup1.FieldInfoTipField.Visible = False
            Me.DatabaseTableFieldGroup1.DatabaseGroupTableField.InfoTipServer.InfoText = "Select a server."
            Me.DatabaseTableFieldGroup1.DatabaseGroupTableField.InfoTipDatabase.InfoText = "Select a database."
            Me.DatabaseTableFieldGroup1.DatabaseGroupTableField.InfoTipTable.InfoText = tableInfo
            Me.DatabaseTableFieldGroup1.FieldSelectorComboBoxField.Visible = False
            Me.DatabaseTableFieldGroup1.DatabaseGroupTableField.Enabled = True

            ' The extra description box appears only for a non-empty text; Nothing and "" both
            ' hide it.
            If Not IsNothing(additionalDesc) AndAlso (additionalDesc <> "") Then
                Me.grpDescriptionForSvrDBGrp.Visible = True
                Me.txtDescriptionForSvrDBgrp.Text = additionalDesc
            Else
                Me.grpDescriptionForSvrDBGrp.Visible = False
            End If
        End Sub

        ''' <summary>
        ''' With exactly two entries in the field combo, index 1 is selected outright. Any other
        ''' count selects the "&lt;Please select a field&gt;" entry by its text.
        ''' </summary>
        Private Sub ResetFieldDropDown()
            If DatabaseTableFieldGroup1.FieldSelectorComboBoxField.Items.Count = 2 Then
                DatabaseTableFieldGroup1.FieldSelectorComboBoxField.SelectedIndex = 1
            Else
                DatabaseTableFieldGroup1.SelectField("<Please select a field>")
            End If
        End Sub


        ''' <summary>
        ''' Prepares the database selector for a FieldName variable. It shows the field row and
        ''' disables the server/database/table group, so only the field can change while the table
        ''' stays as chosen. The field combo is reset only when the variable has no binding, so a
        ''' restored choice is not overwritten.
        ''' </summary>
        Private Sub FieldNameSelected(ByVal fieldInfo As String, ByVal additionalDesc As String)
            If (IsNothing(SubstitutionBindings(GetCurrentKey()))) Then
                ResetFieldDropDown()
            End If
            Me.DatabaseTableFieldGroup1.FieldLabelField.Visible = True
            Me.DatabaseTableFieldGroup1.FieldInfoTipField.Visible = True
            Me.DatabaseTableFieldGroup1.FieldInfoTipField.InfoText = fieldInfo
            Me.DatabaseTableFieldGroup1.FieldSelectorComboBoxField.Visible = True
            Me.DatabaseTableFieldGroup1.DatabaseGroupTableField.Enabled = False
            If Not IsNothing(additionalDesc) AndAlso (additionalDesc <> "") Then
                Me.grpDescriptionForSvrDBGrp.Visible = True
                Me.txtDescriptionForSvrDBgrp.Text = additionalDesc
            Else
                Me.grpDescriptionForSvrDBGrp.Visible = False
            End If
        End Sub

#End Region


#Region "IBasePage"

#End Region
        ''' <summary>
        ''' Set while cmbParentControl is being refilled, so its SelectedValueChanged handler does
        ''' not rebuild the child list for every added item.
        ''' </summary>
        Dim _supressFieldListRefresh As Boolean
        Dim _supressChildControlListRefresh As Boolean
        Private _checkIfTableIsLinked As Boolean = False
        ''' <summary>
        ''' Set to False on load and to True whenever a TableName or FieldName variable is shown.
        ''' </summary>
        Public Property CheckIfTableIsLinked() As Boolean
            Get
                Return _checkIfTableIsLinked
            End Get
            Set(ByVal value As Boolean)
                _checkIfTableIsLinked = value
            End Set
        End Property

#Region "Loading"

        ''' <summary>
        ''' Binds the step to the wizard's current customization. It then starts filling the server
        ''' list, pre-selects the stored server/database/table, resets the flags and finally wires
        ''' the combo handlers. The server list has to exist before PreSelectSvrDBTbl can select in
        ''' it.
        ''' </summary>
        Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
            _currentCustomConfig = CustomConfigWizardDialog.Instance.CustomConfig
            SubstitutionBindings = _currentCustomConfig.UserBindings

            DatabaseTableFieldGroup1.StartPopulatingDBTblFldGrp() 'To Start Populating Server DropDown
            PreSelectSvrDBTbl()
            ResetSubstitutionStepProperties()
            CustomizeDBTableFieldGrp()
        End Sub


        ' Initialize dynamic list when the wizard step is activated
        Public Overrides Sub OnShowStep(ByVal e As TSWizards.ShowStepEventArgs)
            ' Cast kept from the base Wizard; the step later reaches wizard members through
            ' MyBase.Wizard.
            Dim wiz As CustomConfigWizard = CType(MyBase.Wizard, CustomConfigWizard)

            ' initialize record and table control compositors
            SetRecordTableCompositor()

            Dim i As Integer

            ' Initialize list of substitutions.
            lstSubstitutions.Items.Clear()
            ' Both lists are rebuilt on every show, so returning to the step picks up changes to
            ' the customization.
            lbxSubstitutionValues.Items.Clear()

            ' Reset the substitution message.
            lblDescription.Text = ""
            ' Update selection.
            _currentCustomConfig.NumUserSubs = 0
            ' The bindings reference is refreshed in case the customization's UserBindings was
            ' replaced since OnLoad.
            SubstitutionBindings = _currentCustomConfig.UserBindings
            Dim substitution As CodeSubstitution

            ' Counts and lists only the variables the user must answer. UniqueId variables are
            ' skipped. A variable with a Framework value is listed only when that value matches
            ' the current framework version, compared case-insensitively. A variable with no
            ' Framework is always listed. NumUserSubs ends equal to the number of listed items.
            For Each substitution In _currentCustomConfig.Substitutions
                If substitution.TypeParam = "UniqueId" Then
                    ' Not interesting
                    Continue For
                End If

                If Not IsNothing(substitution.Framework) AndAlso Not InvariantUCase(substitution.Framework).Equals(InvariantUCase(DesignerApplicationSettings.Current.FrameworkVersion.ToString())) Then
                    'Not interesting
                Else
                    lstSubstitutions.Items.Add(New ListItem(substitution.NameParam, substitution.NameParam))
                    _currentCustomConfig.NumUserSubs += 1
                End If
            Next

            ' With nothing to configure, the selection UI is hidden and Next and Finish are
            ' enabled at once.
            If (_currentCustomConfig.NumUserSubs = 0) Then
                Me.pnlMain.Visible = False
                Me.lblSubstitutionsLabel.Visible = False
                Me.lblDescription.Visible = False
                StepDescription = "There are no variables to configure."
                Wizard.NextEnabled = True
                EnableFinishStep(True)
            Else
                If (_currentCustomConfig.NumUserSubs > 0) Then
                    ' When at least as many bindings exist as listed variables, each index from
                    ' Count-1 down to 0 is selected in turn. Each selection raises
                    ' lstSubstitutions_SelectedIndexChanged, which restores that variable's stored
                    ' value, and the walk ends on the first item. Otherwise only the first item is
                    ' selected.
                    If (SubstitutionBindings.Count >= _currentCustomConfig.NumUserSubs) Then
                        For i = SubstitutionBindings.Count - 1 To 0 Step -1
                            lstSubstitutions.SelectedIndex = i
                        Next
                    Else
                        lstSubstitutions.SelectedIndex = 0
                    End If
                    SetFocusOnVariableListBox()
                End If
                Me.pnlMain.Visible = True
                Me.lblSubstitutionsLabel.Visible = True
                Me.lblDescription.Visible = True
                StepDescription = "Select a value for each variable."
            End If


            ' Finish stays disabled while fewer bindings exist than listed variables, for example
            ' 2 bound of 3 listed.
            If (_currentCustomConfig.NumUserSubs > 0 AndAlso SubstitutionBindings.Count < _currentCustomConfig.NumUserSubs) Then
                EnableFinishStep(False)
            Else
                EnableFinishStep(True)
            End If
        End Sub
        ''' <summary>
        ''' Gives the variable list keyboard focus so the arrow keys move between variables.
        ''' </summary>
        Private Sub SetFocusOnVariableListBox()
            lstSubstitutions.Select()
            lstSubstitutions.Show()
            lstSubstitutions.Focus()
        End Sub

        ''' <summary>
        ''' Finds the CodeSubstitution whose NameParam matches the selected list item, ignoring
        ''' case, and returns Nothing when none matches. A selected item is required, since its
        ''' Value is read without a check.
        ''' </summary>
        Private Function GetCurrentSubstitution() As CodeSubstitution
            ' Figure out what the current text is
            Dim currentItem As ListItem = CType(lstSubstitutions.SelectedItem, ListItem)

            ' Figure out what type it is.
            Dim substitution As CodeSubstitution
            For Each substitution In CustomConfigWizardDialog.Instance.CustomConfig.Substitutions
                If InvariantLCase(substitution.NameParam) = InvariantLCase(currentItem.Value) Then
                    Return substitution
                End If
            Next
            Return Nothing
        End Function

#End Region


#Region "Inferring Parameters"
        ''' <summary>
        ''' Returns a cached sorted copy of every entry in the designer's resource set for the
        ''' culture stored in SessionState under "DesignerUICulture". A missing culture raises
        ''' ArgumentNullException inside the Try. Any failure is logged and the function ends
        ''' without a Return, so it yields Nothing. Because _resourceList is assigned before the
        ''' work starts, a later call returns whatever entries were added before the failure.
        ''' </summary>
        Public Function GetResourceList() As SortedList
            If Not IsNothing(_resourceList) Then
                Return _resourceList
            End If
            Try
                _resourceList = New SortedList
                Dim resourceManager As System.Resources.ResourceManager = CacheUtils.GetResxResourceManagerForCurrentApp()
                Dim resourceSet As System.Resources.ResXResourceSet
                Dim culture As Globalization.CultureInfo
                Dim currentcultureString As String = CType(SessionState.Item("DesignerUICulture"), String)
                If currentcultureString Is Nothing Then
                    Throw New ArgumentNullException("Cannot determine current culture:SessionState.Item:DesignerUICulture", "Designer internal error")
                End If
                culture = New Globalization.CultureInfo(currentcultureString)
                resourceSet = CType(resourceManager.GetResourceSet(culture, False, False), System.Resources.ResXResourceSet)
                ' A ResXResourceSet enumerates DictionaryEntry pairs, so each pair's key and value
                ' go straight into the SortedList. Adding a duplicate key to a SortedList throws.
                For Each key As System.Collections.DictionaryEntry In CType(resourceSet, System.Collections.IEnumerable)
                    _resourceList.Add(key.Key, key.Value)
                Next

                Return _resourceList
            Catch ex As Exception
                ex = New Exception("Error initializing resource list for application " + ApplicationFunctions.GetApplicationName(), ex)
                DesignerUtilities.LogCaughtException(ex, "", "CustomConfigParameterSubstitutionStep.GetResourceList()", EventLogEntryType.Error)
            End Try
        End Function
        ''' <summary>
        ''' Parses the page file named by the wizard dialog into an element tree and turns it into
        ''' XML with IsdXmlSerializer. It then registers the "GEN" prefix for the serializer's
        ''' namespace so the Find* XPath queries resolve. Returns False, leaving finalRootElement
        ''' unchanged, when the dialog gives no path. Callers run it each time a page-based variable
        ''' is selected, so the page is re-read on every selection.
        ''' </summary>
        Private Function InitializeHtmlRootNode() As Boolean
            Dim parser As FastImlParser
            Dim isdRoot As IsdRootElement

            parser = New FastImlParser

            Dim path As String = GalvaVik.DesignerUI.ConfigWizard.CustomConfigWizardDialog.Instance.HtmlFilePath()
            If path Is Nothing Then
                Return False
            Else
                isdRoot = parser.ParseFile(path)

                XmlSerializer = New IsdXmlSerializer()
                finalRootElement = CType(XmlSerializer.Visit(isdRoot), XmlNode)

                NameSpaceMgr = New XmlNamespaceManager(finalRootElement.OwnerDocument.NameTable)
                NameSpaceMgr.AddNamespace(ImlNameSpace, IsdXmlSerializer.NameSpaceUri)

            End If
            Return True

        End Function


        ' Find the element relying on the type - Take the parent doc node, find all the nodes of type (e.g. record/text) and compare the arrributes that are seralized (match the name attrib for e.g. lname) 
        Private Function FindElement(ByVal parent As XmlNode, ByVal type As String, ByVal name As String) As XmlElement
            ' Convenience overload that uses the namespace manager built by
            ' InitializeHtmlRootNode, so that method must have run first.
            Return FindElement(parent, type, name, Me.NameSpaceMgr)
        End Function

        Function FindElements(ByVal parent As XmlNode, ByVal type As String, ByVal name As String, ByVal nameSpaceMgr As XmlNamespaceManager) As XmlNodeList
            Dim xpath As String = ".//GEN:" + InvariantUCase(type.ToUpper)
            If name IsNot Nothing AndAlso name.Trim() <> "" Then
                xpath = xpath + "[@GEN:NAME='" + name + "']"
            End If

            Return parent.SelectNodes(xpath, nameSpaceMgr)
        End Function

        ''' <summary>
        ''' Same XPath as FindElements but returns only the first match cast to XmlElement, or
        ''' Nothing when no element matches.
        ''' </summary>
        Function FindElement(ByVal parent As XmlNode, ByVal type As String, ByVal name As String, ByVal nameSpaceMgr As XmlNamespaceManager) As XmlElement
            Dim xpath As String = ".//GEN:" + InvariantUCase(type.ToUpper)
            If name IsNot Nothing AndAlso name.Trim() <> "" Then
                xpath = xpath + "[@GEN:NAME='" + name + "']"
            End If

            Return CType(parent.SelectSingleNode(xpath, nameSpaceMgr), XmlElement)
        End Function

        ' To find the nodes without the namespace or a specific type. This is useful if you know certain tag never needs to be prepended with the Solution
        Function FindNode(ByVal parent As XmlNode, ByVal type As String, ByVal name As String, ByVal nameSpaceMgr As XmlNamespaceManager) As XmlNode
            ' An empty type widens the search to any element in the GEN namespace, so callers can
            ' find a control by name alone, whatever its tag.
            Dim xpath As String = ".//GEN:*"
            If Not type.Equals("") Then
                xpath = ".//GEN:" + InvariantUCase(type.ToUpper)
            End If

            If name IsNot Nothing AndAlso name.Trim() <> "" Then
                xpath = xpath + "[@GEN:NAME='" + name + "']"
            End If

            Return parent.SelectSingleNode(xpath, nameSpaceMgr)
        End Function

        ''' <summary>
        ''' Returns every GEN-namespace descendant, optionally only those with the given GEN:NAME;
        ''' PopulateChildControlList uses it with an empty name to walk all controls inside a
        ''' parent.
        ''' </summary>
        Function FindAllElements(ByVal parent As XmlNode, ByVal name As String, ByVal nameSpaceMgr As XmlNamespaceManager) As XmlNodeList
            Dim xpath As String = ".//GEN:*"

            If name IsNot Nothing AndAlso name.Trim() <> "" Then
                xpath = xpath + "[@GEN:NAME='" + name + "']"
            End If

            Return parent.SelectNodes(xpath, nameSpaceMgr)
        End Function

        ''' <summary>
        ''' Compares against upper-case forms, which matches the upper-case element names that the
        ''' XPath queries in this class look for. TEMPLATE and GROUP elements are excluded from
        ''' child control lists, and every other element name is accepted.
        ''' </summary>
        Public Function IsValidRecordControlElement(ByVal type As String) As Boolean
            Select Case type
                Case "Template".ToUpper, "Group".ToUpper
                    Return False
                Case Else
                    Return True
            End Select
        End Function

        ''' <summary>
        ''' Lists FieldValue components that carry both Table and Field attributes. Each item shows
        ''' "Name (Table.Field)" and keeps the bare Name as its value, e.g. display "Phone
        ''' (Customers.Phone)", value "Phone". Components missing either attribute are left out.
        ''' </summary>
        Private Sub ShowAvailableFieldValues()
            SetVisibilityForSubstitutionValues(CustomValuePanelTypes.SubstitutionValuesListBox)
            lbxSubstitutionValues.Items.Clear()


            Dim agroup As ComponentDefinitions.ComponentAttributeGroup
            For Each agroup In CustomConfigWizardDialog.Instance.ComponentDefinition.GetAttributeGroups().Values
                If agroup.GetAttribute("Type") = "FieldValue" Then
                    Dim fieldText As String = ""
                    If agroup.IsAttributePresent("Table") AndAlso agroup.IsAttributePresent("Field") Then
                        fieldText = " (" + agroup.GetAttribute("Table") + "." + agroup.GetAttribute("Field") + ")"

                        Dim litem As New ListItem(agroup.GetAttribute("Name") + fieldText, agroup.GetAttribute("Name"))
                        lbxSubstitutionValues.Items.Add(litem)
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Shows the free-text panel. Setting txtValue.Text raises txtValue_TextChanged when the
        ''' text changes, which binds the default value at once.
        ''' </summary>
        Private Sub EnableEnterValuePanel(ByVal defaultValue As String)

            SetVisibilityForSubstitutionValues(CustomValuePanelTypes.EnterValue)

            Dim currentItem = lstSubstitutions.SelectedItem.value
            txtValue.Text = defaultValue
        End Sub

        ''' <summary>
        ''' Shows the resource panel and fills the resource list on first use. A default value that
        ''' is an existing resource key selects that key under the first radio button and clears the
        ''' free-text box. Any other default, including Nothing, goes into the free-text box under
        ''' the second radio button, and the resource combo is disabled.
        ''' </summary>
        Private Sub EnableEnterResourcePanel(ByVal defaultValue As String)
            SetVisibilityForSubstitutionValues(CustomValuePanelTypes.EnterResource)
            If Not Me.HasValues Then
                Me.InitializeResourcePicker(Nothing)
            End If
            Dim resources As SortedList = Me.GetValues()

            If defaultValue IsNot Nothing AndAlso resources.Contains(defaultValue) Then
                Me.RadioButton1.Checked = True
                Me.cmbResourceList.Enabled = True
                ShowResourceKey(defaultValue)
                SetFocusOnVariableListBox()
                Me.txtNewvalue.Text = ""
                Me.txtNewvalue.Enabled = False
            Else
                Me.RadioButton2.Checked = True
                Me.txtNewvalue.Enabled = True
                Me.txtNewvalue.Text = defaultValue
                SetFocusOnVariableListBox()
                ShowResourceKey("")
                Me.cmbResourceList.Enabled = False
            End If
        End Sub

        ''' <summary>
        ''' Shows the file panel for a File variable. If the variable is unbound but the MainForm
        ''' cache holds a FileInfo for it from an earlier pass through the wizard, that file is
        ''' re-applied first. The labels then show the chosen file and, for a DLL, its copy target.
        ''' </summary>
        Private Sub EnableFileBrowsePanel(ByVal additionalDesc As String)
            SetVisibilityForSubstitutionValues(CustomValuePanelTypes.OpenFileDialog)

            Dim key As Object = GetCurrentKey()

            ' Check if user went forward and backwards in the wizard - Updating the Bindings from protected Sub variable
            If IsNothing(SubstitutionBindings(key)) AndAlso MainForm.Instance.ConfigWizardPreviouslySelectedValues.ContainsKey(key) AndAlso Not IsNothing(MainForm.Instance.ConfigWizardPreviouslySelectedValues(key)) AndAlso TypeOf (MainForm.Instance.ConfigWizardPreviouslySelectedValues(key)) Is IO.FileInfo Then
                Dim selectedFile As IO.FileInfo = CType(MainForm.Instance.ConfigWizardPreviouslySelectedValues(key), IO.FileInfo)
                UpdateBindingsForThisFileInfo(selectedFile, GetCurrentSubstitution)
            End If

            ' Determine whether the selected value is valid.
            Dim currentItem = lstSubstitutions.SelectedItem.value
            Dim selectedFileName As String = ""


            Dim destinationFileName As String = ""

            ' if the item selected doesn't exist in the projectfiles get a "" as the file name.
            Dim fi = CType(_currentCustomConfig.SelectedFiles2(currentItem), IO.FileInfo)

            If Not IsNothing(fi) AndAlso fi.Exists Then
                selectedFileName = fi.FullName
                ' TrimStart strips the leading dot, so "Tools.dll" gives "DLL". A DLL is shown
                ' together with its copy target in the application's bin folder.
                If InvariantUCase(fi.Extension.TrimStart("."c)) = "DLL" Then
                    destinationFileName = ApplicationFunctions.GetApplicationDirectory() + "\bin\" + fi.Name
                End If
            End If

            ' The configuration complete panel displays the file names
            Me.lblSelectedFile.Text = selectedFileName
            Me.lblDestinationFile.Text = destinationFileName

            ' Three label states: a DLL shows source and destination, any other existing file
            ' shows only the source, and no file hides all four labels.
            If destinationFileName <> "" Then
                Me.Label2.Visible = True
                Me.lblSelectedFile.Visible = True
                Me.Label3.Visible = True
                Me.lblDestinationFile.Visible = True
            Else
                If selectedFileName <> "" Then
                    Me.Label2.Visible = True
                    Me.lblSelectedFile.Visible = True
                    Me.Label3.Visible = False
                    Me.lblDestinationFile.Visible = False
                Else
                    Me.Label2.Visible = False
                    Me.lblSelectedFile.Visible = False
                    Me.Label3.Visible = False
                    Me.lblDestinationFile.Visible = False
                End If
            End If

            ' Unlike the database panel, an empty but non-null description still shows the
            ' description group.
            If Not IsNothing(additionalDesc) Then
                Me.grpDescription.Visible = True
                Me.lblAdditionalDesc.Text = additionalDesc
            Else
                Me.grpDescription.Visible = False
                Me.lblAdditionalDesc.Text = ""
            End If
        End Sub


        ''' <summary>
        ''' Lists every Table component as "Name (Table)" with Name as the value; the Table
        ''' attribute is read without a presence check.
        ''' </summary>
        Private Sub ShowAvailableTableComponents()
            SetVisibilityForSubstitutionValues(CustomValuePanelTypes.SubstitutionValuesListBox)
            lbxSubstitutionValues.Items.Clear()


            Dim agroup As ComponentDefinitions.ComponentAttributeGroup
            For Each agroup In CustomConfigWizardDialog.Instance.ComponentDefinition.GetAttributeGroups().Values
                If agroup.GetAttribute("Type") = "Table" Then
                    Dim fieldText As String = " (" + agroup.GetAttribute("Table") + ")"

                    Dim litem As New ListItem(agroup.GetAttribute("Name") + fieldText, agroup.GetAttribute("Name"))
                    lbxSubstitutionValues.Items.Add(litem)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Lists FieldSort and Literal components. When both Table and Field are present as
        ''' passthrough attributes, their resolved values are appended, e.g. "Title (Books.Title)".
        ''' Otherwise only the name is shown.
        ''' </summary>
        Private Sub ShowAvailableFieldLabels()
            SetVisibilityForSubstitutionValues(CustomValuePanelTypes.SubstitutionValuesListBox)
            lbxSubstitutionValues.Items.Clear()

            Dim fieldText As String
            Dim litem As ListItem

            Dim agroup As ComponentDefinitions.ComponentAttributeGroup
            For Each agroup In CustomConfigWizardDialog.Instance.ComponentDefinition.GetAttributeGroups().Values
                If agroup.GetAttribute("Type") = "FieldSort" OrElse agroup.GetAttribute("Type") = "Literal" Then
                    If agroup.IsPassthroughAttributePresent("Table") AndAlso agroup.IsPassthroughAttributePresent("Field") Then
                        fieldText = " (" + agroup.GetRawPassthroughAttributeValueWithType("Table", True).GetResolvedValue(True) + "." + agroup.GetRawPassthroughAttributeValueWithType("Field", True).GetResolvedValue(True) + ")"
                    Else
                        fieldText = ""
                    End If

                    litem = New ListItem(agroup.GetAttribute("Name") + fieldText, agroup.GetAttribute("Name"))
                    lbxSubstitutionValues.Items.Add(litem)
                End If
            Next

        End Sub

        ''' <summary>
        ''' Lists every Button component, then preselects the wizard's ControlName if one is set.
        ''' Setting SelectedIndex raises the list's handler, which binds that button. A name that is
        ''' not in the list gives index -1, so nothing is selected.
        ''' </summary>
        Private Sub ShowAvailableButtons()
            SetVisibilityForSubstitutionValues(CustomValuePanelTypes.SubstitutionValuesListBox)
            lbxSubstitutionValues.Items.Clear()

            Dim buttonName As String
            Dim litem As ListItem

            Dim controlName As String
            Dim agroup As ComponentDefinitions.ComponentAttributeGroup
            For Each agroup In CustomConfigWizardDialog.Instance.ComponentDefinition.GetAttributeGroups().Values
                controlName = agroup.GetAttribute("Type")
                buttonName = agroup.GetAttribute("Name")
                If agroup.GetAttribute("Type") = "Button" Then
                    litem = New ListItem(agroup.GetAttribute("Name"), agroup.GetAttribute("Name"))
                    lbxSubstitutionValues.Items.Add(litem)
                End If
            Next
            If CustomConfigWizardDialog.Instance.ControlName <> "" Then
                Me.lbxSubstitutionValues.SelectedIndex = Me.FindItemWithValue(Me.lbxSubstitutionValues, CustomConfigWizardDialog.Instance.ControlName)
                _codeUpdated = True
            End If

        End Sub

        Private Sub ShowAvailableControls(ByVal htmlExists As Boolean)
            SetVisibilityForSubstitutionValues(CustomValuePanelTypes.SubstitutionValuesListBox)
            lbxSubstitutionValues.Items.Clear()


            Dim cleangen As ComponentDefinitions.ComponentAttributeGroup
            Dim controlEle As XmlElement
            If htmlExists Then

                For Each cleangen In CustomConfigWizardDialog.Instance.ComponentDefinition.GetAttributeGroups().Values
                    If cleangen.IsAttributePresent("Name") AndAlso cleangen.IsAttributePresent("Type") Then
                        controlEle = FindElement(Me.finalRootElement, cleangen.GetAttribute("Type"), cleangen.GetAttribute("Name"))

                        If controlEle IsNot Nothing Then
                            Dim litem As New ListItem(cleangen.GetAttribute("Name"), cleangen.GetAttribute("Name"))

                            lbxSubstitutionValues.Items.Add(litem)
                        End If
                    End If
                Next
            End If

        End Sub


        ''' <summary>
        ''' Fills the parent/child control selector for RecordControl and TableControl variables.
        ''' The parent combo is built only while the panel is hidden and the combo is empty, so it
        ''' is filled once and then reused. After the panel is shown, the child combo is set to the
        ''' current binding, or to the placeholder when unbound.
        ''' </summary>
        Private Sub ShowAvailableRecordTableControls(ByVal isRecordControl As Boolean, ByVal htmlExists As Boolean, ByVal contType As CustomControlType)
            If htmlExists = False Then
                Exit Sub
            End If

            If Not Me.pnlControlsSelector.Visible Then

                If Me.cmbParentControl.Items.Count < 1 Then

                    ' Suppression stays on while items are added and the selection is set, so
                    ' cmbParentControl_SelectedValueChanged does not rebuild the child list
                    ' midway. PopulateChildControlList is then called once, directly.
                    _supressChildControlListRefresh = True
                    Me.cmbParentControl.Items.Clear()
                    Me.cmbParentControl.Items.Add(New ListItem(PLEASE_SELECT_STRING))

                    Dim nodes As XmlNodeList
                    If isRecordControl Then
                        nodes = FindElements(finalRootElement, "Record", "", NameSpaceMgr)

                        ' Record elements are listed only for record controls, and only those with
                        ' a compositor in the component definition, shown and stored under their
                        ' own name.
                        For i As Integer = 0 To nodes.Count - 1
                            Dim ele As XmlNode = nodes.Item(i)
                            Dim controlName As String = ele.Attributes("GEN:NAME").Value
                            Dim exists As Boolean = CustomConfigWizardDialog.Instance.ComponentDefinition.IsCompositorExisting(controlName)

                            If exists Then
                                Dim litem As New ListItem(controlName, controlName)
                                Me.cmbParentControl.Items.Add(litem)
                            End If
                        Next
                    End If
                    nodes = FindElements(finalRootElement, "Table", "", NameSpaceMgr)

                    For i As Integer = 0 To nodes.Count - 1
                        Dim ele As XmlNode = nodes.Item(i)
                        Dim controlName As String = ele.Attributes("GEN:NAME").Value
                        Dim exists As Boolean = CustomConfigWizardDialog.Instance.ComponentDefinition.IsCompositorExisting(controlName)

                        If exists Then
                            Dim childControlName As String = controlName
                            ' For record controls a table entry is shown as its item-template
                            ' record control id while its value stays the table name, so
                            ' PopulateChildControlList can still find the table node.
                            If isRecordControl Then
                                Dim itemTempRecCtrlId As String
                                itemTempRecCtrlId = NamingPolicy.GetItemTemplateRecordControlId(controlName)
                                childControlName = itemTempRecCtrlId
                            End If
                            Dim litem As New ListItem(childControlName, controlName)
                            Me.cmbParentControl.Items.Add(litem)
                        End If
                    Next

                    ' Preselects the wizard's record control when one is named; otherwise the
                    ' placeholder is selected and the child combo and its label stay disabled
                    ' until a parent is picked.
                    If Not CustomConfigWizardDialog.Instance.RecordControlName.Equals("") Then
                        BinderUtils.SetSelectedItemValue(cmbParentControl, CustomConfigWizardDialog.Instance.RecordControlName, False)
                    Else
                        BinderUtils.SetSelectedItemValue(cmbParentControl, PLEASE_SELECT_STRING, False)
                        Me.cmbChildControl.Enabled = False
                        Me.lblChildControlLabel.Enabled = False
                    End If
                    PopulateChildControlList(CType(Me.cmbParentControl.SelectedItem.value, String), contType)
                    _supressChildControlListRefresh = False
                End If
                SetVisibilityForSubstitutionValues(CustomValuePanelTypes.ControlsPanel)
            End If

            Dim currentItem As String = CType(lstSubstitutions.SelectedItem.value, String)
            ' Rebuilds the key from the selected item in the same way GetCurrentKey does, using
            ' the item's value.
            Dim key As TypeNameHashkey = New TypeNameHashkey(_currentCustomConfig.GetSubstitutionType(currentItem), currentItem)


            Dim existingValue As String
            ' The following is done only on the ControlType list.
            existingValue = CType(SubstitutionBindings(key), String)
            If existingValue = "" Then
                BinderUtils.SetSelectedItemValue(cmbChildControl, PLEASE_SELECT_STRING, False)
            Else
                BinderUtils.SetSelectedItemValue(cmbChildControl, existingValue, False)
            End If

        End Sub


        ''' <summary>
        ''' Lists control class names for RecordControlClass and TableControlClass variables.
        ''' Records are listed first when a record class is wanted, then tables. For record classes
        ''' a table contributes its item-template record control id instead of its class name. When
        ''' nothing is found, one entry carrying INVALID_VALUE explains why, e.g. "There are no
        ''' record on this page".
        ''' </summary>
        Private Sub ShowAvailableRecordTableControlClasses(ByVal isRecordControl As Boolean, ByVal htmlExists As Boolean)
            SetVisibilityForSubstitutionValues(CustomValuePanelTypes.SubstitutionValuesListBox)
            lbxSubstitutionValues.Items.Clear()

            Dim restype As String = "table"
            If htmlExists Then
                If isRecordControl Then
                    restype = "record"
                    Dim class_nodes As XmlNodeList = FindElements(finalRootElement, "Record", "", NameSpaceMgr)

                    For i As Integer = 0 To class_nodes.Count - 1
                        Dim ele As XmlNode = class_nodes.Item(i)
                        Dim controlName As String = ele.Attributes("GEN:NAME").Value
                        Dim exists As Boolean = CustomConfigWizardDialog.Instance.ComponentDefinition.IsCompositorExisting(controlName)
                        If exists Then
                            Dim conClass As String
                            conClass = NamingPolicy.GetControlClassName(controlName)

                            Dim litem As New ListItem(conClass, conClass)
                            lbxSubstitutionValues.Items.Add(litem)
                        End If
                    Next
                End If

                Dim nodes As XmlNodeList
                nodes = FindElements(finalRootElement, "Table", "", NameSpaceMgr)

                For i As Integer = 0 To nodes.Count - 1
                    Dim ele As XmlNode = nodes.Item(i)
                    Dim controlName As String = ele.Attributes("GEN:NAME").Value
                    Dim exists As Boolean = CustomConfigWizardDialog.Instance.ComponentDefinition.IsCompositorExisting(controlName)

                    If exists Then
                        Dim conClass As String
                        conClass = NamingPolicy.GetControlClassName(controlName)

                        If isRecordControl Then
                            Dim itemTempRecCtrlId As String
                            itemTempRecCtrlId = NamingPolicy.GetItemTemplateRecordControlId(controlName)
                            conClass = itemTempRecCtrlId
                        End If

                        Dim litem As New ListItem(conClass, conClass)
                        lbxSubstitutionValues.Items.Add(litem)
                    End If
                Next

            End If
            ' Preselection raises the list's SelectedIndexChanged and so binds the class from
            ' GetRecordTableControlClass straight away; an empty or unknown name gives index -1,
            ' so nothing is selected.
            If (lbxSubstitutionValues.Items.Count > 0) Then
                lbxSubstitutionValues.SelectedIndex = FindItemWithValue(lbxSubstitutionValues, GetRecordTableControlClass(isRecordControl))
                _codeUpdated = True
            End If
            If lbxSubstitutionValues.Items.Count = 0 Then
                lbxSubstitutionValues.Items.Add(New ListItem("There are no " & restype & " on this page", INVALID_VALUE))
            End If

        End Sub


        ''' <summary>
        ''' Lists FieldFilter and DateFilter components that are also present as elements in the
        ''' parsed page; nothing is listed when no page was parsed.
        ''' </summary>
        Private Sub ShowAvailableFilters(ByVal htmlExists As Boolean)
            SetVisibilityForSubstitutionValues(CustomValuePanelTypes.SubstitutionValuesListBox)
            lbxSubstitutionValues.Items.Clear()


            Dim cleangen As ComponentDefinitions.ComponentAttributeGroup
            Dim filterEle As XmlElement
            If htmlExists Then

                For Each cleangen In CustomConfigWizardDialog.Instance.ComponentDefinition.GetAttributeGroups().Values
                    If cleangen.IsAttributePresent("Name") AndAlso cleangen.IsAttributePresent("Type") Then
                        If cleangen.GetAttribute("Type") = "FieldFilter" OrElse cleangen.GetAttribute("Type") = "DateFilter" Then
                            filterEle = FindElement(finalRootElement, cleangen.GetAttribute("Type"), cleangen.GetAttribute("Name"))

                            If filterEle IsNot Nothing Then
                                Dim litem As New ListItem(cleangen.GetAttribute("Name"), cleangen.GetAttribute("Name"))

                                lbxSubstitutionValues.Items.Add(litem)
                            End If
                        End If
                    End If
                Next
            End If

        End Sub

        Private Sub ShowDatabaseTableFieldGrp()
            SetVisibilityForSubstitutionValues(CustomValuePanelTypes.TableFieldPanel)
        End Sub

        ''' <summary>
        ''' Fixed list of column type names taken from the enum's ToString, so each bound value is
        ''' the enum member's name.
        ''' </summary>
        Private Sub ShowAvailableColumnTypes()
            SetVisibilityForSubstitutionValues(CustomValuePanelTypes.SubstitutionValuesListBox)
            lbxSubstitutionValues.Items.Clear()
            lbxSubstitutionValues.Items.Add(New ListItem(BaseClasses.Data.BaseColumn.ColumnTypes.Date.ToString()))
            lbxSubstitutionValues.Items.Add(New ListItem(BaseClasses.Data.BaseColumn.ColumnTypes.DateTime.ToString()))
            lbxSubstitutionValues.Items.Add(New ListItem(BaseClasses.Data.BaseColumn.ColumnTypes.Decimal.ToString()))
            lbxSubstitutionValues.Items.Add(New ListItem(BaseClasses.Data.BaseColumn.ColumnTypes.Float.ToString()))
            lbxSubstitutionValues.Items.Add(New ListItem(BaseClasses.Data.BaseColumn.ColumnTypes.Integer.ToString()))
            lbxSubstitutionValues.Items.Add(New ListItem(BaseClasses.Data.BaseColumn.ColumnTypes.Money.ToString()))
            lbxSubstitutionValues.Items.Add(New ListItem(BaseClasses.Data.BaseColumn.ColumnTypes.PrimitiveByteArray.ToString()))
            lbxSubstitutionValues.Items.Add(New ListItem(BaseClasses.Data.BaseColumn.ColumnTypes.Time.ToString()))
            lbxSubstitutionValues.Items.Add(New ListItem(BaseClasses.Data.BaseColumn.ColumnTypes.Blob.ToString()))
            lbxSubstitutionValues.Items.Add(New ListItem(BaseClasses.Data.BaseColumn.ColumnTypes.Boolean.ToString()))
            lbxSubstitutionValues.Items.Add(New ListItem(BaseClasses.Data.BaseColumn.ColumnTypes.AutoInc.ToString()))
            lbxSubstitutionValues.Items.Add(New ListItem(BaseClasses.Data.BaseColumn.ColumnTypes.Long.ToString()))
            lbxSubstitutionValues.Items.Add(New ListItem(BaseClasses.Data.BaseColumn.ColumnTypes.LongVarChar.ToString()))
            lbxSubstitutionValues.Items.Add(New ListItem(BaseClasses.Data.BaseColumn.ColumnTypes.VarChar.ToString()))
            lbxSubstitutionValues.Items.Add(New ListItem(BaseClasses.Data.BaseColumn.ColumnTypes.LongBinary.ToString()))
            lbxSubstitutionValues.Items.Add(New ListItem(BaseClasses.Data.BaseColumn.ColumnTypes.ValLookup.ToString()))
            lbxSubstitutionValues.Items.Add(New ListItem(BaseClasses.Data.BaseColumn.ColumnTypes.Double.ToString()))
            lbxSubstitutionValues.Items.Add(New ListItem(BaseClasses.Data.BaseColumn.ColumnTypes.Char.ToString()))
            lbxSubstitutionValues.Items.Add(New ListItem(BaseClasses.Data.BaseColumn.ColumnTypes.Guid.ToString()))
        End Sub

        ''' <summary>
        ''' Lists FieldValue components whose FieldDisplayStyle is "DropDownList", shown as "Name
        ''' (Table.Field)" with the bare name as value.
        ''' </summary>
        Private Sub ShowAvailableDropDownListControls()
            SetVisibilityForSubstitutionValues(CustomValuePanelTypes.SubstitutionValuesListBox)
            lbxSubstitutionValues.Items.Clear()


            Dim agroup As ComponentDefinitions.ComponentAttributeGroup
            For Each agroup In CustomConfigWizardDialog.Instance.ComponentDefinition.GetAttributeGroups().Values
                If agroup.GetAttribute("Type") = "FieldValue" Then
                    If agroup.GetAttribute("FieldDisplayStyle") = "DropDownList" Then
                        Dim fieldText As String = " (" + agroup.GetAttribute("Table") + "." + agroup.GetAttribute("Field") + ")"

                        Dim litem As New ListItem(agroup.GetAttribute("Name") + fieldText, agroup.GetAttribute("Name"))
                        lbxSubstitutionValues.Items.Add(litem)
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Offers the fixed choices declared on the variable itself; a variable that cannot be
        ''' found by name leaves the list empty.
        ''' </summary>
        Private Sub ShowSpecifiedItems()
            SetVisibilityForSubstitutionValues(CustomValuePanelTypes.SubstitutionValuesListBox)
            lbxSubstitutionValues.Items.Clear()
            Dim valserial As CodeSubstitution = CustomConfigWizardDialog.Instance.CustomConfig.GetCodeSubstitution(CType(Me.lstSubstitutions.SelectedItem.value, String))

            If valserial IsNot Nothing Then
                Dim value As String
                For Each value In valserial.SpecifiedItems
                    lbxSubstitutionValues.Items.Add(New ListItem(value))
                Next
            End If
        End Sub

        ''' <summary>
        ''' Offers every project file whose lower-cased relative path contains ".rpt", stripped to a
        ''' bare name. For example "Reports\Sales.rpt" becomes "Sales", because the text after the
        ''' last backslash is kept and then the lower- and upper-case extension is removed.
        ''' </summary>
        Private Sub ShowCrystalReportFilesInProject()
            SetVisibilityForSubstitutionValues(CustomValuePanelTypes.SubstitutionValuesListBox)
            lbxSubstitutionValues.Items.Clear()

            Dim valserial As CodeSubstitution = CustomConfigWizardDialog.Instance.CustomConfig.GetCodeSubstitution(CType(Me.lstSubstitutions.SelectedItem.value, String))

            If valserial IsNot Nothing Then
                Dim rptext As String = ".rpt"
                Dim slash As String = "\"
                ' Get Files from VSProject
                Dim proj As New VSProjectFile()
                Dim file As String
                For Each file In proj.GetFileRelPaths()
                    If InvariantLCase(file).IndexOf(rptext) > -1 Then
                        ' Get rid of the path and file extension.
                        Dim lfile As String = file
                        If lfile.IndexOf(slash) > -1 Then
                            Dim tstr = lfile.Substring(lfile.LastIndexOf(slash) + 1)
                            lfile = tstr
                        End If
                        ' Get Rid of the file extension
                        lfile = lfile.Replace(InvariantLCase(rptext), "").Replace(InvariantUCase(rptext), "")
                        ' Add them to list box.
                        lbxSubstitutionValues.Items.Add(New ListItem(lfile))
                    End If
                Next
            End If
        End Sub

        ' Make value list on the fly.  
        Private Sub lstSubstitutions_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lstSubstitutions.SelectedIndexChanged
            ' Updated desctiption text.
            Dim substitution As CodeSubstitution = GetCurrentSubstitution()

            ' Determine whether the selected value is valid.
            If (substitution IsNot Nothing) Then
                ' The key is built from the CodeSubstitution's own type and name, matching the
                ' keys GetCurrentKey produces for the same item.
                Dim key As TypeNameHashkey = New TypeNameHashkey(substitution.TypeParam, substitution.NameParam)

                Me.lblDescription.Text = substitution.DescriptionParam

                ' Show the appropriate selector panel.
                Select Case substitution.TypeParam
                    Case "Button"       ' Button Substitutions
                        ShowAvailableButtons()

                    Case "ColumnType"   ' ColumnType substitutions
                        ShowAvailableColumnTypes()

                    Case "Control"       ' Control Substitutions
                        Dim result4 As Boolean = InitializeHtmlRootNode()
                        ShowAvailableControls(result4)

                    Case "FieldLabel"   ' Field Label substitutions
                        ShowAvailableFieldLabels()

                    Case "FieldName"    ' Field Name substitutions
                        ShowDatabaseTableFieldGrp()
                        FieldNameSelected(substitution.DescriptionParam, substitution.AdditionalDescription)
                        CheckIfTableIsLinked = True

                    Case "FieldValue"   ' Field Value substitutions
                        ShowAvailableFieldValues()

                    Case "Filter"
                        Dim result3 As Boolean = InitializeHtmlRootNode()
                        ShowAvailableFilters(result3)

                    Case "DropDownList"
                        ShowAvailableDropDownListControls()

                    Case "Table"
                        ShowAvailableTableComponents()

                    Case "TableName"    ' Table Name substitutions
                        ShowDatabaseTableFieldGrp()
                        TableNameSelected(substitution.DescriptionParam, substitution.AdditionalDescription)
                        CheckIfTableIsLinked = True

                    Case "ListItem"
                        ShowSpecifiedItems()

                    Case "CrystalReportsClass"
                        ShowCrystalReportFilesInProject()

                    Case "RecordControl"
                        Dim result2 As Boolean = InitializeHtmlRootNode()
                        ShowAvailableRecordTableControls(True, result2, CustomControlType.All)

                    Case "TableControl"
                        Dim result1 As Boolean = InitializeHtmlRootNode()
                        ShowAvailableRecordTableControls(False, result1, CustomControlType.All)

                    Case "RecordControlClass"
                        Dim result As Boolean = InitializeHtmlRootNode()
                        ShowAvailableRecordTableControlClasses(True, result)

                    Case "TableControlClass"
                        Dim result5 As Boolean = InitializeHtmlRootNode()
                        ShowAvailableRecordTableControlClasses(False, result5)

                    Case "File"
                        EnableFileBrowsePanel(substitution.AdditionalDescription)

                    ' Resource values take their default from the current binding, so returning to
                    ' the variable restores the chosen key or typed text.
                    Case "ResourceValue"
                        If Me.lblDescription.Text = "" Then
                            Me.lblDescription.Text = "Select/Enter a message to use."
                        End If

                        Dim currentValue As String = CStr(SubstitutionBindings(key))
                        EnableEnterResourcePanel(currentValue)

                End Select

                ' Restores an earlier choice from this step's bindings or, failing that, from the
                ' MainForm cache kept across wizard runs. The restore is skipped when neither has
                ' the key.
                If (SubstitutionBindings(key) IsNot Nothing) OrElse MainForm.Instance.ConfigWizardPreviouslySelectedValues.ContainsKey(key) Then
                    Dim foundCurrentvalue As Boolean = True

                    Dim savedVariableValue As SubstitutionVariableInformation = Nothing
                    If Not IsNothing(SubstitutionBindings(key)) AndAlso TypeOf (SubstitutionBindings(key)) Is SubstitutionVariableInformation Then
                        savedVariableValue = CType(SubstitutionBindings(key), SubstitutionVariableInformation)
                    ElseIf MainForm.Instance.ConfigWizardPreviouslySelectedValues.ContainsKey(key) AndAlso TypeOf (MainForm.Instance.ConfigWizardPreviouslySelectedValues(key)) Is SubstitutionVariableInformation Then
                        savedVariableValue = CType(MainForm.Instance.ConfigWizardPreviouslySelectedValues(key), SubstitutionVariableInformation)
                    End If

                    ' TableName restore cascades server, database, table by exact text. For
                    ' example, a server not found gives index -1, and the binding is removed
                    ' because the stored table can no longer be confirmed. Each SelectedIndex
                    ' assignment also raises the combo handlers wired in CustomizeDBTableFieldGrp.
                    If IsNothing(savedVariableValue) = False AndAlso savedVariableValue.SubstitutionType = "TableName" Then
                        Dim intserverName As Integer = Me.DatabaseTableFieldGroup1.DatabaseGroupTableField.cmbServers.FindStringExact(savedVariableValue.ServerName)
                        Me.DatabaseTableFieldGroup1.DatabaseGroupTableField.cmbServers.SelectedIndex = intserverName
                        If intserverName >= 0 Then
                            Dim intdatabaseName As Integer = Me.DatabaseTableFieldGroup1.DatabaseGroupTableField.cmbDatabase.FindStringExact(savedVariableValue.DatabaseName)
                            Me.DatabaseTableFieldGroup1.DatabaseGroupTableField.cmbDatabase.SelectedIndex = intdatabaseName
                            If intdatabaseName >= 0 Then
                                Dim inttableName As Integer = Me.DatabaseTableFieldGroup1.DatabaseGroupTableField.cmbTable.FindStringExact(savedVariableValue.SubstitutionValue)
                                Me.DatabaseTableFieldGroup1.DatabaseGroupTableField.cmbTable.SelectedIndex = inttableName
                                If inttableName < 0 Then
                                    foundCurrentvalue = False
                                End If
                            Else
                                foundCurrentvalue = False
                            End If
                        Else
                            foundCurrentvalue = False
                        End If
                    ElseIf IsNothing(savedVariableValue) = False AndAlso savedVariableValue.SubstitutionType = "FieldName" Then
                        Dim intFieldName As Integer = Me.DatabaseTableFieldGroup1.FieldSelectorComboBoxField.FindStringExact(CType(savedVariableValue.SubstitutionValue, String))
                        If (intFieldName >= 0) Then
                            Me.DatabaseTableFieldGroup1.FieldSelectorComboBoxField.SelectedIndex = intFieldName
                        Else
                            foundCurrentvalue = False
                        End If
                    ElseIf Me.lbxSubstitutionValues.Visible Then
                        Me.lbxSubstitutionValues.SelectedIndex = FindItemWithValue(lbxSubstitutionValues, CType(SubstitutionBindings(key), String))
                    End If

                    If foundCurrentvalue = False Then
                        Me.RemoveFromSubstitution(key)
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Any list pick is committed at once; UpdateSubsitutionBindings skips the INVALID_VALUE
        ''' entry.
        ''' </summary>
        Private Sub lbxSubstitutionValues_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lbxSubstitutionValues.SelectedIndexChanged
            UpdateSubsitutionBindings(lbxSubstitutionValues, GetCurrentSubstitution())
        End Sub

        ''' <summary>
        ''' Typing new text clears the resource key selection, so the resource panel never holds
        ''' both a key and free text.
        ''' </summary>
        Private Sub txtNewvalue_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
            If txtNewvalue.Text <> "" Then
                ShowResourceKey("")
            End If
        End Sub

        Private Sub MonitorResourceChanged()
            AddHandler Me.cmbResourceList.SelectedIndexChanged, AddressOf cmbResourceList_Changed
        End Sub

        ''' <summary>
        ''' The reverse of txtNewvalue_TextChanged: choosing a resource key empties the free-text
        ''' box.
        ''' </summary>
        Private Sub cmbResourceList_Changed(ByVal Sender As Object, ByVal e As EventArgs)
            If Me.cmbResourceList.Text <> "" Then
                Me.txtNewvalue.Text = ""
            End If
        End Sub

        Private Sub txtValue_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtValue.TextChanged
            UpdateSubsitutionBindings(txtValue, GetCurrentSubstitution())
        End Sub

        ''' <summary>
        ''' Builds the binding key from the selected variable's text and its type looked up on the
        ''' customization. OnShowStep creates each item with the same text and value, so this
        ''' matches keys built from the value elsewhere.
        ''' </summary>
        Private Function GetCurrentKey() As TypeNameHashkey
            Dim currentItemText As String = CType(Me.lstSubstitutions.SelectedItem.Text, String)
            Dim currentItemType As String = _currentCustomConfig.GetSubstitutionType(currentItemText)
            Dim key As New TypeNameHashkey(currentItemType, currentItemText)
            Return key
        End Function

        ''' <summary>
        ''' Central write path for every value surface. It stores the current control's value under
        ''' the selected variable's key, mirrors it into the MainForm cache, copies the table back
        ''' to the customization, and re-evaluates Finish. The value taken depends on the control
        ''' type. ResourceListControl instances change nothing here.
        ''' </summary>
        Private Sub UpdateSubsitutionBindings(ByRef controlContainingValues As Windows.Forms.Control, ByVal currentSubstitution As CodeSubstitution)
            Dim bRemoveKeyValue As Boolean = False

            Dim key As TypeNameHashkey = GetCurrentKey()

            If TypeOf controlContainingValues Is System.Windows.Forms.ListBox Then
                Dim lbx As System.Windows.Forms.ListBox = CType(controlContainingValues, System.Windows.Forms.ListBox)

                If lbx.SelectedItem IsNot Nothing Then
                    ' The explanatory "There are no ... on this page" entry has value
                    ' INVALID_VALUE and is never bound.
                    If Not lbx.SelectedItem.value = INVALID_VALUE Then
                        SubstitutionBindings(key) = lbx.SelectedItem.value
                        UpdateMainFormCache(key, lbx.SelectedItem.value)
                    End If
                End If
            ElseIf TypeOf controlContainingValues Is System.Windows.Forms.ComboBox Then
                Dim cmb As System.Windows.Forms.ComboBox = CType(controlContainingValues, System.Windows.Forms.ComboBox)
                If cmb.SelectedItem IsNot Nothing Then
                    If TypeOf cmb.SelectedItem Is RichListItem Then
                        Dim substitutionValue As RichListItem = CType(cmb.SelectedItem, RichListItem)
                        Dim substVariableInfo As SubstitutionVariableInformation = Nothing

                        ' TableName and FieldName bindings record the whole server/database/table
                        ' (and field) context, not just the chosen text. Any placeholder in that
                        ' chain marks the choice as incomplete, and the key is removed instead of
                        ' stored.
                        If currentSubstitution.TypeParam = "TableName" OrElse currentSubstitution.TypeParam = "FieldName" Then
                            Dim currentServer As RichListItem = CType(Me.DatabaseTableFieldGroup1.DatabaseGroupTableField.cmbServers.SelectedItem, RichListItem)
                            Dim currentDatabase As RichListItem = CType(Me.DatabaseTableFieldGroup1.DatabaseGroupTableField.cmbDatabase.SelectedItem, RichListItem)
                            Dim currentTable As RichListItem = CType(Me.DatabaseTableFieldGroup1.DatabaseGroupTableField.cmbTable.SelectedItem, RichListItem)
                            Dim currentField As RichListItem = CType(Me.DatabaseTableFieldGroup1.FieldSelectorComboBoxField.SelectedItem, RichListItem)

                            ' To check whether Server, Database or Table has been selected or not
                            If (InvariantUCase(currentServer.Value).Equals(InvariantUCase("<Please select a server>")) OrElse InvariantUCase(currentDatabase.Value).Equals(InvariantUCase("<Please select a database>")) OrElse InvariantUCase(currentTable.Value).Equals(InvariantUCase("<Please select a table>"))) Then
                                bRemoveKeyValue = True
                            End If

                            ' To Check if field has been selected or not - If User chooses an incomplete way then the step is incomplete and hence returns
                            If currentSubstitution.TypeParam = "FieldName" AndAlso InvariantUCase(currentField.Value).Equals(InvariantUCase("<Please select a field>")) Then
                                bRemoveKeyValue = True
                            End If

                            substVariableInfo = New SubstitutionVariableInformation(currentSubstitution.TypeParam, CType(cmb.SelectedItem.value, String))
                            ' The database item's Info is cast to DatabaseConnection, so the
                            ' database combo's items must carry a connection there.
                            substVariableInfo.DatabaseConnectionName = CType(currentDatabase.Info, BaseClasses.Configuration.DatabaseConnection).ConnectionName
                            substVariableInfo.TableName = currentTable.Value
                            substVariableInfo.ServerName = currentServer.Value
                            substVariableInfo.DatabaseName = currentDatabase.Value
                            substVariableInfo.Connection = CType(currentDatabase.Info, BaseClasses.Configuration.DatabaseConnection)
                            substVariableInfo.SubstitutionValue = CType(cmb.SelectedItem.value, String)
                            substVariableInfo.SubstitutionType = currentSubstitution.TypeParam
                        End If

                        If Not bRemoveKeyValue Then
                            SubstitutionBindings(key) = substVariableInfo
                            UpdateMainFormCache(key, substVariableInfo)
                        Else
                            RemoveFromSubstitution(key)
                        End If
                    Else
                        ' A combo item that is not a RichListItem, such as a child control in
                        ' cmbChildControl, is stored as its plain value.
                        SubstitutionBindings(key) = cmb.SelectedItem.value
                        UpdateMainFormCache(key, cmb.SelectedItem.value)
                    End If
                End If

            ElseIf TypeOf controlContainingValues Is System.Windows.Forms.Button Then
                Dim btn As System.Windows.Forms.Button = CType(controlContainingValues, System.Windows.Forms.Button)
                ' Only the Browse button commits a file. The binding gets the Tag set by
                ' UpdateBindingsForThisFileInfo, a DLL's bare name or a path, while the cache
                ' keeps the FileInfo itself so EnableFileBrowsePanel can re-apply it later.
                If InvariantUCase(btn.Text).Equals(InvariantUCase(Me.btnBrowse.Text)) Then
                    SubstitutionBindings(key) = lblSelectedFile.Tag
                    UpdateMainFormCache(key, _currentCustomConfig.SelectedFiles2(GetCurrentSubstitution.NameParam))
                End If
            ElseIf TypeOf controlContainingValues Is System.Windows.Forms.TextBox Then
                Dim txt As System.Windows.Forms.TextBox = CType(controlContainingValues, System.Windows.Forms.TextBox)
                If txt.Text IsNot Nothing Then
                    SubstitutionBindings(key) = txt.Text
                    UpdateMainFormCache(key, txt.Text)
                End If
            ElseIf TypeOf controlContainingValues Is ResourceListControl Then
                ' Do Nothing, because onSave of that control pushes the current value in the widget list.
            End If

            ' Writing the same table back keeps the customization's UserBindings pointing at the
            ' current bindings even if SubstitutionBindings was reassigned.
            _currentCustomConfig.UserBindings = SubstitutionBindings

            ' Finish requires at least one binding per listed variable; for example 3 listed
            ' variables with 3 bindings enables it.
            If (SubstitutionBindings.Count < CustomConfigWizardDialog.Instance.CustomConfig.NumUserSubs) Then
                EnableFinishStep(False)
            Else
                EnableFinishStep(True)
            End If
        End Sub

        ''' <summary>
        ''' Case-insensitive search by item value that returns the zero-based index, or -1 when no
        ''' item matches. Assigning -1 to a ListBox's SelectedIndex clears its selection.
        ''' </summary>
        Private Function FindItemWithValue(ByVal lBox As System.Windows.Forms.ListBox, ByVal val As String) As Integer
            Dim i As Integer
            i = 0
            For Each Item As ListItem In lBox.Items
                If InvariantLCase(Item.Value) = InvariantLCase(val) Then
                    Return i
                End If
                i = i + 1
            Next
            Return -1
        End Function

#End Region

#Region "Substitution Selector Panels"

        ''' <summary>
        ''' Shows the table/field panel if hidden and, when a string binding exists for the selected
        ''' variable's value, selects it in the field combo.
        ''' </summary>
        Private Sub ShowTableFieldSelector()
            If Not Me.pnlTableFieldSelector.Visible Then
                SetVisibilityForSubstitutionValues(CustomValuePanelTypes.TableFieldPanel)
            End If

            Dim existingValue As String = CType(SubstitutionBindings(Me.lstSubstitutions.SelectedItem.value), String)
            If existingValue = "" Then
                'Do nothing
            Else
                BinderUtils.SetSelectedItemValue(Me.DatabaseTableFieldGroup1.FieldSelectorComboBoxField, existingValue, True)
            End If
        End Sub

        ''' <summary>
        ''' Fills the child combo with controls found inside the chosen parent element. An empty
        ''' parent name returns at once and leaves the combo as it was. The parent is found by name
        ''' whatever its tag. Only named descendants with a compositor in the component definition
        ''' are added, and TEMPLATE and GROUP elements are skipped.
        ''' </summary>
        Private Sub PopulateChildControlList(ByVal selectedParentControl As String, ByVal contType As CustomControlType)

            If selectedParentControl = "" Then
                Return
            End If
            Me.cmbChildControl.Items.Clear()
            Me.cmbChildControl.Sorted = True
            Me.cmbChildControl.Items.Add(New ListItem(PLEASE_SELECT_STRING))

            Dim nodes As XmlNodeList
            Dim ele As XmlNode = FindNode(Me.finalRootElement, "", selectedParentControl, NameSpaceMgr)

            If Not ele Is Nothing Then

                Dim substitution As CodeSubstitution = GetCurrentSubstitution()
                ' For a TableControl variable every valid descendant of the parent is offered,
                ' whatever contType says.
                If substitution.TypeParam = "TableControl" Then
                    nodes = FindAllElements(ele, "", NameSpaceMgr)

                    For i As Integer = 0 To nodes.Count - 1
                        ele = nodes.Item(i)
                        If (IsValidRecordControlElement(ele.LocalName)) Then
                            Dim controlName As String = ele.Attributes("GEN:NAME").Value
                            Dim exists As Boolean = CustomConfigWizardDialog.Instance.ComponentDefinition.IsCompositorExisting(controlName)

                            If exists Then
                                Dim litem As New ListItem(controlName, controlName)
                                Me.cmbChildControl.Items.Add(litem)
                            End If
                        End If
                    Next
                Else
                    Dim eleName As String = ele.LocalName
                    ' For other variables a Table parent is narrowed to its ITEMTEMPLATE element
                    ' first, so only controls in the repeated row are listed.
                    If eleName.ToUpper.Equals("Table".ToUpper) Then
                        ele = FindNode(ele, "ItemTemplate", "", NameSpaceMgr)
                    End If

                    nodes = FindAllElements(ele, "", NameSpaceMgr)

                    For i As Integer = 0 To nodes.Count - 1
                        ele = nodes.Item(i)
                        If (IsValidRecordControlElement(ele.LocalName)) Then
                            Dim controlName As String = ele.Attributes("GEN:NAME").Value

                            Dim exists As Boolean = CustomConfigWizardDialog.Instance.ComponentDefinition.IsCompositorExisting(controlName)
                            If exists Then
                                ' contType filters the rows: DropdownLists adds nothing, All adds
                                ' every match, and Buttons adds only compositors whose Type is
                                ' "Button".
                                Select Case contType
                                    Case CustomControlType.DropdownLists
                                        'Do Nothing
                                    Case CustomControlType.All
                                        Dim litem As New ListItem(controlName, controlName)
                                        Me.cmbChildControl.Items.Add(litem)
                                    Case CustomControlType.Buttons
                                        Dim rget As ComponentDefinitions.ComponentAttributeGroup = CustomConfigWizardDialog.Instance.ComponentDefinition.GetCompositor(controlName)
                                        If rget.GetAttribute("Type") = "Button" Then
                                            Dim litem As New ListItem(controlName, controlName)
                                            Me.cmbChildControl.Items.Add(litem)
                                        End If
                                End Select
                            End If
                        End If
                    Next
                End If

                ' The combo always holds at least the placeholder here, so this test passes. The
                ' wizard's ControlName is preselected when set, and the placeholder otherwise.
                If (Me.cmbChildControl.Items.Count > 0) Then
                    If CustomConfigWizardDialog.Instance.ControlName <> "" Then
                        BinderUtils.SetSelectedItemValue(cmbChildControl, CustomConfigWizardDialog.Instance.ControlName, False)
                    Else
                        BinderUtils.SetSelectedItemValue(cmbChildControl, PLEASE_SELECT_STRING, False)
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Makes exactly one of the six value surfaces visible and brings it to the front; every
        ''' other surface is hidden. Any other enum value throws.
        ''' </summary>
        Private Sub SetVisibilityForSubstitutionValues(ByVal visibilityType As CustomValuePanelTypes)

            Select Case visibilityType
                Case CustomValuePanelTypes.ControlsPanel
                    Me.pnlControlsSelector.Visible = True
                    Me.pnlControlsSelector.BringToFront()
                    Me.pnlTableFieldSelector.Visible = False
                    Me.lbxSubstitutionValues.Visible = False
                    Me.pnlOpenFileDialog.Visible = False
                    Me.pnlEnterValue.Visible = False
                    Me.pnlEnterResource.Visible = False

                Case CustomValuePanelTypes.TableFieldPanel
                    Me.pnlTableFieldSelector.Visible = True
                    Me.pnlTableFieldSelector.BringToFront()
                    Me.lbxSubstitutionValues.Visible = False
                    Me.pnlControlsSelector.Visible = False
                    Me.pnlOpenFileDialog.Visible = False
                    Me.pnlEnterValue.Visible = False
                    Me.pnlEnterResource.Visible = False

                Case CustomValuePanelTypes.SubstitutionValuesListBox
                    Me.lbxSubstitutionValues.Visible = True
                    Me.lbxSubstitutionValues.BringToFront()
                    Me.pnlTableFieldSelector.Visible = False
                    Me.pnlControlsSelector.Visible = False
                    Me.pnlOpenFileDialog.Visible = False
                    Me.pnlEnterValue.Visible = False
                    Me.pnlEnterResource.Visible = False

                Case CustomValuePanelTypes.OpenFileDialog
                    Me.pnlOpenFileDialog.Visible = True
                    Me.pnlOpenFileDialog.BringToFront()
                    Me.lbxSubstitutionValues.Visible = False
                    Me.pnlTableFieldSelector.Visible = False
                    Me.pnlControlsSelector.Visible = False
                    Me.pnlEnterValue.Visible = False
                    Me.pnlEnterResource.Visible = False
                Case CustomValuePanelTypes.EnterValue
                    Me.pnlEnterValue.Visible = True
                    Me.pnlEnterValue.BringToFront()
                    Me.lbxSubstitutionValues.Visible = False
                    Me.pnlTableFieldSelector.Visible = False
                    Me.pnlControlsSelector.Visible = False
                    Me.pnlOpenFileDialog.Visible = False
                    Me.pnlEnterResource.Visible = False
                Case CustomValuePanelTypes.EnterResource
                    Me.lbxSubstitutionValues.Visible = False
                    Me.pnlTableFieldSelector.Visible = False
                    Me.pnlControlsSelector.Visible = False
                    Me.pnlOpenFileDialog.Visible = False
                    Me.pnlEnterValue.Visible = False
                    Me.pnlEnterResource.Visible = True
                    Me.pnlEnterResource.BringToFront()
                Case Else
                    Throw New Exception("Unknown Substitution Panel type: " & visibilityType)
            End Select

        End Sub

#End Region

#Region "Control Selector"

        ''' <summary>
        ''' Ignored while the parent combo is being refilled. Choosing the placeholder empties and
        ''' disables the child combo. A real parent enables it and lists every child control.
        ''' </summary>
        Private Sub cmbParentControl_SelectedValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbParentControl.SelectedValueChanged
            If Not _supressChildControlListRefresh Then
                If Me.cmbParentControl.SelectedItem.value = PLEASE_SELECT_STRING Then
                    Me.cmbChildControl.Items.Clear()
                    Me.cmbChildControl.Enabled = False
                    Me.lblChildControlLabel.Enabled = False
                Else
                    Me.lblChildControlLabel.Enabled = True
                    Me.cmbChildControl.Enabled = True
                    PopulateChildControlList(CType(Me.cmbParentControl.SelectedItem.value, String), CustomControlType.All)
                End If
            End If
        End Sub
        ''' <summary>
        ''' Sets the wizard dialog's SafeClassPath to the source file the customization will go
        ''' into, by CustomizationType. Data access and record types derive the file name from the
        ''' table name inferred from the variables. The folder depends on whether the application
        ''' targets framework 2.0: "Business Layer" for 2.0, "Data Access Layer" otherwise. Visual
        ''' Basic cases do not fall through, so the empty cases ("Page", the three constructor
        ''' types, "RecordControl") all leave SafeClassPath as it was.
        ''' </summary>
        Private Sub SetSourceFilePathInDialog(ByVal cc As CodeCustomization)
            Dim langExt As String
            ' The language extension is appended only to the page file names; the NamingPolicy
            ' helpers receive the code language and build their own names.
            If DesignerSettings.Current.CodeLanguage = System.Management.CodeLanguage.CSharp Then
                langExt = ".cs"
            Else
                langExt = ".vb"
            End If

            Dim fileType As String = cc.CustomizationType
            Select Case fileType
                Case "Page"
                    Exit Select

                Case "DataAccessClass"
                    Dim tableName As String = CType(Wizard, CustomConfigWizard).InferTableNameFromVariables()
                    Dim baseFileName As String = NamingPolicy.GetTableAccessClassFileName(tableName, DesignerSettings.Current.CodeLanguage)
                    If ApplicationFunctions.IsFrameWork20() Then
                        CustomConfigWizardDialog.Instance.SafeClassPath = CustomConfigWizard.FindPagePropertiesSourcePageText("Business Layer", baseFileName)
                    Else
                        CustomConfigWizardDialog.Instance.SafeClassPath = CustomConfigWizard.FindPagePropertiesSourcePageText("Data Access Layer", baseFileName)
                    End If

                Case "SQLAccessClass"
                    Dim tableName As String = CType(Wizard, CustomConfigWizard).InferTableNameFromVariables()
                    Dim baseFileName As String = NamingPolicy.GetTableSqlAccessClassFileName(tableName, DesignerSettings.Current.CodeLanguage)

                    CustomConfigWizardDialog.Instance.SafeClassPath = CustomConfigWizard.FindPagePropertiesSourcePageText("Data Access Layer", baseFileName)

                Case "InstructionsOnly"
                    CustomConfigWizardDialog.Instance.SafeClassPath = ""
                Case "SignInControl"
                    CustomConfigWizardDialog.Instance.SafeClassPath = CustomConfigWizard.FindPagePropertiesSourcePageText("Pages", "SignIn_Control.ascx" + langExt)

                Case "BasePage"

                    CustomConfigWizardDialog.Instance.SafeClassPath = CustomConfigWizard.FindPagePropertiesSourcePageText("Pages", "BaseApplicationPage" + langExt)

                Case "CSharpPageConstructor"
                Case "CSharpTableControlConstructor"
                Case "CSharpRecordControlConstructor"
                    'Don't change the safeClassPath

                Case "RecordClass"
                    Dim tableName As String = CType(Wizard, CustomConfigWizard).InferTableNameFromVariables()
                    ' The record class path is set only when a table name could be inferred; a
                    ' Nothing table name leaves SafeClassPath unchanged.
                    If Not tableName Is Nothing Then
                        ' Base class name for the record class and related classes
                        Dim baseFileName As String = NamingPolicy.GetRecordClassFileName(tableName, DesignerSettings.Current.CodeLanguage)
                        ' record classes are a little special - it's not in the same path as others
                        If ApplicationFunctions.IsFrameWork20() Then
                            CustomConfigWizardDialog.Instance.SafeClassPath = CustomConfigWizard.FindPagePropertiesSourcePageText("Business Layer", baseFileName)
                        Else
                            CustomConfigWizardDialog.Instance.SafeClassPath = CustomConfigWizard.FindPagePropertiesSourcePageText("Data Access Layer", baseFileName)
                        End If
                    End If
                Case "CSharpRecordClassConstructor"
                    Dim tableName As String = CType(Wizard, CustomConfigWizard).InferTableNameFromVariables()
                    Dim baseFileName As String = NamingPolicy.GetRecordClassFileName(tableName, DesignerSettings.Current.CodeLanguage)
                    CustomConfigWizardDialog.Instance.SafeClassPath = CustomConfigWizard.FindPagePropertiesSourcePageText("Data Access Layer", baseFileName)

                Case "RecordControl"
            End Select
        End Sub

        ''' <summary>
        ''' Placeholder picks are ignored, so choosing "&lt;Please Select&gt;" neither binds nor
        ''' removes the current value.
        ''' </summary>
        Private Sub cmbChildControl_SelectedValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbChildControl.SelectedValueChanged
            If Me.cmbChildControl.SelectedItem.text <> PLEASE_SELECT_STRING Then
                UpdateSubsitutionBindings(Me.cmbChildControl, GetCurrentSubstitution())
            End If
        End Sub

#End Region

#Region "Maintaing Values: Select/Reset"

        ''' <summary>
        ''' Joins the names of listed variables that have no binding with ", ". For example, with A,
        ''' B and C listed and only B bound, the result is "A, C".
        ''' </summary>
        Private Function GetMissingSubstitutions() As String
            Dim strMissingSubstitutions As String = ""
            Dim listItem As ListItem

            ' Initialize list of substitutions.
            For Each listItem In Me.lstSubstitutions.Items
                If SubstitutionBindings(New TypeNameHashkey(_currentCustomConfig.GetSubstitutionType(listItem.Value), listItem.Value)) Is Nothing Then
                    strMissingSubstitutions = strMissingSubstitutions & IIf(strMissingSubstitutions = "", listItem.Value, ", " + listItem.Value)
                End If
            Next
            Return strMissingSubstitutions
        End Function

        ' Before closing this step, make sure all substitutions are fully bound.
        Public Overrides Sub OnValidateStep(ByVal e As CancelEventArgs)
            ' Check if the number of selected substitution variable value is equal to the total number of 'user intervened' variables.
            If Me.lstSubstitutions.Items.Count > SubstitutionBindings.Count Then
                ' Compares listed variables with stored bindings. When any are missing, the user
                ' is told which ones and the step change is cancelled. Otherwise the target source
                ' path is resolved before leaving.
                System.Windows.Forms.MessageBox.Show("Please select substitutions for " + GetMissingSubstitutions(), "Missing Substitution Values", System.Windows.Forms.MessageBoxButtons.OK)
                e.Cancel = True
            Else
                SetSourceFilePathInDialog(CustomConfigWizardDialog.Instance.CustomConfig)
            End If

        End Sub


        ''' <summary>
        ''' Applies a chosen file to the current File variable. A file that does not exist is
        ''' ignored. Otherwise the file is recorded in SelectedFiles2 by variable name, the tag is
        ''' set, and the binding is committed through the Browse button path.
        ''' </summary>
        Private Sub UpdateBindingsForThisFileInfo(ByVal fi As IO.FileInfo, ByVal cs As CodeSubstitution)
            Dim migBase As String = CommonUtils.GetApplicationPath("", "")

            If Not fi.Exists Then
                Exit Sub
            End If

            Dim filepathname As String = fi.FullName
            If filepathname.StartsWith(migBase) Then
                filepathname = FileUtils.GetRelativePathFromFullPath(migBase, filepathname)

            End If

            Me.Label2.Visible = True
            Me.lblSelectedFile.Visible = True
            Me.lblSelectedFile.Text = fi.FullName
            _currentCustomConfig.SelectedFiles2(cs.NameParam) = fi
            ' The tag holds what gets bound. A DLL keeps its file name minus the last four
            ' characters ("Tools.dll" gives "Tools"). A file under the application folder keeps a
            ' path relative to the application path derived from the HTML editor's file, or from
            ' the application folder when there is no wizard. Any other file keeps its full path.
            Select Case InvariantUCase(fi.Extension.TrimStart("."c))
                Case "DLL"
                    Me.lblSelectedFile.Tag = fi.Name.Substring(0, fi.Name.Length - 4)
                Case Else
                    Dim wiz As CustomConfigWizard = CType(MyBase.Wizard, CustomConfigWizard)
                    Dim thisHTMLFileRelativePath As String = ""

                    If fi.FullName.StartsWith(migBase) Then
                        If Not IsNothing(wiz) Then
                            thisHTMLFileRelativePath = wiz.HTMLEditor.FullFilePath
                        Else
                            thisHTMLFileRelativePath = migBase
                        End If
                        Me.lblSelectedFile.Tag = FileUtils.GetRelativePathFromFullPath(CommonUtils.GetApplicationPath(thisHTMLFileRelativePath, ""), fi.FullName)
                    Else
                        Me.lblSelectedFile.Tag = fi.FullName
                    End If
            End Select

            ' DLLs also show where they will be copied, the application's bin folder plus the file
            ' name.
            If InvariantUCase(fi.Extension.TrimStart("."c)) = "DLL" Then
                Dim toLocation As String = migBase + "\bin\" + fi.Name
                Me.Label3.Visible = True
                Me.lblDestinationFile.Visible = True
                Me.lblDestinationFile.Text = toLocation
            End If

            ' Passing btnBrowse sends UpdateSubsitutionBindings into its Button branch, whose text
            ' comparison with btnBrowse.Text then holds.
            UpdateSubsitutionBindings(Me.btnBrowse, GetCurrentSubstitution())

        End Sub
        ''' <summary>
        ''' Opens a file picker for the current File variable. It starts in the folder of the
        ''' previous pick if that file still exists, and in the application folder otherwise. It
        ''' limits the filter to the variable's extension, and re-checks the extension after the
        ''' dialog, because a user can still type any file name.
        ''' </summary>
        Private Sub btnBrowse_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnBrowse.Click
            Dim substitution As CodeSubstitution = GetCurrentSubstitution()

            If OpenFileDialog.FileName <> "" Then
                If IO.File.Exists(OpenFileDialog.FileName) Then
                    Dim folderName As String = System.IO.Path.GetDirectoryName(OpenFileDialog.FileName)
                    OpenFileDialog.InitialDirectory = folderName
                Else
                    OpenFileDialog.InitialDirectory = CommonUtils.GetApplicationPath("", "")
                End If
            Else
                OpenFileDialog.InitialDirectory = CommonUtils.GetApplicationPath("", "")
            End If

            OpenFileDialog.FileName = "" ' Clear the old file name.

            If substitution.NameParam <> "" Then
                OpenFileDialog.Title = "Select the " + substitution.NameParam
            Else
                OpenFileDialog.Title = "Select the file"
            End If

            Dim strFilter As String = ""
            ' The extension is normalised to lower case with a leading dot, e.g. "RPT" becomes
            ' ".rpt", giving the filter ".rpt|*.rpt". Without an extension all files are offered.
            If Not IsNothing(substitution) AndAlso Not IsNothing(substitution.FileExtension) AndAlso substitution.FileExtension <> "" Then
                strFilter = InvariantLCase(substitution.FileExtension)
                If strFilter.Substring(0, 1) <> "." Then
                    strFilter = "." + strFilter
                End If
                OpenFileDialog.Filter = strFilter & "|*" & strFilter
            Else
                OpenFileDialog.Filter = "All Files|*.*"
            End If
            OpenFileDialog.FilterIndex = 0

            Dim result As System.Windows.Forms.DialogResult = OpenFileDialog.ShowDialog()

            If result = DialogResult.OK Then
                Dim fi As New System.IO.FileInfo(OpenFileDialog.FileName)

                ' Validate file extension to what the user chooses 
                If strFilter <> "" And InvariantLCase(fi.Extension) <> strFilter Then
                    MsgBox(fi.Name & " is not a " & strFilter & " file.")
                    Exit Sub
                End If
                UpdateBindingsForThisFileInfo(fi, substitution)
            End If
        End Sub

        ''' <summary>
        ''' Adds or overwrites the key in the MainForm cache; entries are never removed here, so the
        ''' cache keeps the last value even after a binding is dropped.
        ''' </summary>
        Private Sub UpdateMainFormCache(ByVal key As Object, ByVal val As Object)
            If Not MainForm.Instance.ConfigWizardPreviouslySelectedValues.ContainsKey(key) Then
                MainForm.Instance.ConfigWizardPreviouslySelectedValues.Add(key, val)
            Else
                MainForm.Instance.ConfigWizardPreviouslySelectedValues(key) = val
            End If
        End Sub


        ''' <summary>
        ''' Keeps the description label 16 pixels to the right of the splitter's left edge when the
        ''' splitter moves; its vertical position is unchanged.
        ''' </summary>
        Private Sub splitVertical_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles splitVertical.SplitterMoved
            Me.lblDescription.Location = New System.Drawing.Point(Me.splitVertical.Location.X + 16, Me.lblDescription.Location.Y)
        End Sub

#End Region

#Region "Substitution for Resource"

        ''' <summary>
        ''' The resource key currently selected in cmbResourceList, or "" when nothing is selected.
        ''' </summary>
        Public ReadOnly Property CurrentValue() As String
            Get
                If Not IsNothing(Me.cmbResourceList.SelectedItem) Then
                    Return CType(Me.cmbResourceList.SelectedItem, ListItem).Value
                Else
                    Return ""
                End If
            End Get
        End Property

        ''' <summary>
        ''' True only once InitializeResourceList has loaded at least one resource entry;
        ''' EnableEnterResourcePanel uses it to load the list only once.
        ''' </summary>
        Public Function HasValues() As Boolean
            If (IsNothing(_valueList)) Then
                Return False
            ElseIf _valueList.Count < 1 Then
                Return False
            Else
                Return True
            End If
        End Function

        ''' <summary>
        ''' Forgets the loaded resources so the next EnableEnterResourcePanel reloads them.
        ''' </summary>
        Public Sub ResetControl()
            _currentResourceFileName = ""
            _valueList = Nothing
            Me.cmbResourceList.Items.Clear()
            UpdateShowAsLabel()
        End Sub

        Public Function GetValues() As SortedList
            Return _valueList
        End Function

        ''' <summary>
        ''' Skipped at design time, when the control is sited in a designer, so the resource set is
        ''' not loaded there.
        ''' </summary>
        Public Sub InitializeResourcePicker(ByVal currentValue As PassthroughValue)
            If Not Me.Site Is Nothing AndAlso Me.Site.DesignMode Then
                Return
            End If
            InitializeResourceList(currentValue)
        End Sub


        ''' <summary>
        ''' Selects the given key when it is a loaded resource; an unknown key, including "", clears
        ''' both the selection and the combo text. The "Displays as" label follows either way.
        ''' </summary>
        Public Sub ShowResourceKey(ByVal key As String)
            ' _valueList has to be loaded already, since Contains is called on it directly.
            If _valueList.Contains(key) Then
                BinderUtils.SetSelectedItemValue(Me.cmbResourceList, key, False)
            Else
                Me.cmbResourceList.SelectedItem = Nothing
                Me.cmbResourceList.Text = ""
            End If

            UpdateShowAsLabel()
        End Sub

#Region "Private Stuff"
        ''' <summary>
        ''' Lazily built copy of every resource entry, returned by GetResourceList.
        ''' </summary>
        Private _resourceList As SortedList
        ''' <summary>
        ''' Resource file path for the current culture, recorded when the resource list is loaded.
        ''' </summary>
        Private _currentResourceFileName As String
        ''' <summary>
        ''' Resource keys and their texts as loaded for the picker; UpdateShowAsLabel looks texts up
        ''' here by the selected key.
        ''' </summary>
        Private _valueList As SortedList
        Const DISPLAYS_AS = "Displays as: "
        ''' <summary>
        ''' Loads every resource key for the designer culture into the combo and _valueList, then
        ''' presets the combo from currentValue. Failures, including a missing culture, are logged
        ''' and leave whatever was loaded so far.
        ''' </summary>
        Private Sub InitializeResourceList(ByVal currentValue As PassthroughValue)
            Try

                _valueList = New SortedList
                Dim resourceManager As System.Resources.ResourceManager = CacheUtils.GetResxResourceManagerForCurrentApp()
                Dim resourceSet As System.Resources.ResXResourceSet
                Dim culture As System.Globalization.CultureInfo
                Dim currentcultureString As String = CType(SessionState.Item("DesignerUICulture"), String)
                If currentcultureString Is Nothing Then
                    Throw New ArgumentNullException("Cannot determine current culture:SessionState.Item:DesignerUICulture", "Designer internal error")
                End If
                culture = New System.Globalization.CultureInfo(currentcultureString)
                resourceSet = CType(resourceManager.GetResourceSet(culture, False, False), System.Resources.ResXResourceSet)
                ' Deliberately using implicit means to enumerate the collection, to avoid BC30491
                Dim enumerator As IDictionaryEnumerator = resourceSet.GetEnumerator()
                ' For example, with culture "en-US" the name ends in "\Bin\" + application name +
                ' ".en-US.resx".
                _currentResourceFileName = CommonUtils.GetCodePath() + "\Bin\" + ApplicationFunctions.GetApplicationName() + "." + currentcultureString + ".resx"
                While CType(enumerator, System.Collections.IEnumerator).MoveNext()
                    Me.cmbResourceList.Items.Add(New ListItem(CType(enumerator.Key, String)))
                    _valueList.Add(enumerator.Key, enumerator.Value)
                End While

                Me.cmbResourceList.Sorted = True

                ' A non-literal current value switches the combo to the DropDown style so the text
                ' can be shown even if it is not a listed key, and then tries to select it as a
                ' key.
                If Not currentValue Is Nothing AndAlso currentValue.Value <> "" Then

                    If CDbl(currentValue.Type) = CDbl(PassthroughValue.LITERAL_TYPE) Then
                        Me.cmbResourceList.Text = currentValue.Value
                    Else
                        Me.cmbResourceList.DropDownStyle = ComboBoxStyle.DropDown
                        Me.cmbResourceList.Text = currentValue.Value
                    End If

                    BinderUtils.SetSelectedItemValue(Me.cmbResourceList, currentValue.Value, False)
                    UpdateShowAsLabel()
                Else
                    Me.lblShowAs.Visible = False
                End If

            Catch ex As System.Exception
                ex = New Exception(ApplicationFunctions.GetApplicationName() + " Application not Loaded", ex)
                DesignerUtilities.LogCaughtException(ex, "", "ResourcePickerDropDownList.InitializeResourceList()", EventLogEntryType.Error)
            End Try
        End Sub

        ''' <summary>
        ''' Writes the picker's state onto the binding control as a typed passthrough, only when
        ''' that control's tag has a compositor. A selected key is saved with type 0, and typed text
        ''' with no selection is saved with type 2.
        ''' </summary>
        Friend Sub SavePassthrough(ByRef currentBindingControl As TagBinderBase, ByVal attrName As String)
            ' Bound Value

            If Not currentBindingControl Is Nothing AndAlso currentBindingControl.ComponentDefinition IsNot Nothing AndAlso currentBindingControl.ComponentDefinition.IsCompositorExisting(currentBindingControl.TagName) Then
                If Not Me.cmbResourceList.SelectedItem Is Nothing Then
                    currentBindingControl.SetTypedPassthrough(attrName, New PassthroughValue(BinderUtils.GetSelectedItemValue(Me.cmbResourceList), 0))
                Else
                    currentBindingControl.SetTypedPassthrough(attrName, New PassthroughValue(Me.cmbResourceList.Text, 2))
                End If
            End If
        End Sub

        Private Sub cmbResourceList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbResourceList.SelectedIndexChanged
            UpdateShowAsLabel()
        End Sub

        Private Sub cmbResourceList_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbResourceList.TextChanged
            UpdateShowAsLabel()
        End Sub

        ''' <summary>
        ''' Previews the text a choice will display. For a selected key the resource text is shown,
        ''' e.g. key "Greeting" mapped to "Hello" gives Displays as: "Hello". With no selection the
        ''' typed text itself is quoted, and an empty combo hides the label.
        ''' </summary>
        Private Sub UpdateShowAsLabel()
            If cmbResourceList.SelectedItem Is Nothing OrElse (cmbResourceList.SelectedItem.value = "") Then
                If cmbResourceList.Text = "" Then
                    Me.lblShowAs.Visible = False
                Else
                    Me.lblShowAs.Visible = True
                    Me.lblShowAs.Text = CType(DISPLAYS_AS & """" & Me.cmbResourceList.Text & """", String)
                End If
            Else
                Me.lblShowAs.Visible = True
                Me.lblShowAs.Text = CType(DISPLAYS_AS & """" & _valueList(Me.cmbResourceList.SelectedItem.value) & """", String)
            End If
        End Sub

        ''' <summary>
        ''' Commits the resource choice when focus leaves the panel: the combo under the first radio
        ''' button, the free text under the second. An empty free-text box gets the prompt text
        ''' instead and is not bound.
        ''' </summary>
        Private Sub pnlEnterResource_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles pnlEnterResource.Leave
            If RadioButton1.Checked Then
                ' validate 1 yes this is it
                If Me.cmbResourceList.Text <> "" Then
                    UpdateSubsitutionBindings(cmbResourceList, GetCurrentSubstitution())
                End If
            Else
                ' validate 2
                If Me.txtNewvalue.Text <> "" Then
                    UpdateSubsitutionBindings(txtNewvalue, GetCurrentSubstitution())
                Else
                    Me.txtNewvalue.Text = "{enter the text here}"
                End If
            End If
        End Sub
        ''' <summary>
        ''' Switches input to the resource combo; the result of Focus is not used, the call is made
        ''' for its effect.
        ''' </summary>
        Private Sub RadioButton1_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButton1.CheckedChanged
            Me.cmbResourceList.Enabled = True
            If Not Me.cmbResourceList.Focus Then
            End If
            Me.txtNewvalue.Enabled = False
        End Sub

        ''' <summary>
        ''' Switches input to the free-text box and puts in the prompt text when it is empty, so the
        ''' box is never blank while it is the active choice.
        ''' </summary>
        Private Sub RadioButton2_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButton2.CheckedChanged
            Me.txtNewvalue.Enabled = True
            If Not Me.txtNewvalue.Focus Then
            End If
            If Me.txtNewvalue.Text = "" Then
                Me.txtNewvalue.Text = "{enter the text here}"
            End If
            Me.cmbResourceList.Enabled = False
        End Sub
#End Region

#End Region



    End Class
End Namespace
