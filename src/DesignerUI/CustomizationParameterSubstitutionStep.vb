' Drives a wizard step in which the user binds each code-substitution variable of the selected
' customization to a concrete value. The values come from lists built from the component
' definition, the parsed page markup, database schemas, project files or a file dialog. OnShowStep
' fills lstSubstitutions with the variables for the current framework, and selecting one routes by
' its TypeParam to a Show... method that fills the value list or one of several panels. Each pick
' flows into UpdateSubsitutionBindings, which stores a SubstitutionVariableInformation in the
' SubstitutionBindings hashtable under the variable name, relabels the list entry, reapplies all
' bindings and refreshes the code preview. After each update, whether the bindings count has
' reached the listed count is passed to EnableFinishStep, and OnValidateStep refuses to leave
' while variables are unbound.
Imports System.IO
Imports System.Xml
Imports BaseClasses.Configuration
Imports BaseClasses.Data
Imports BaseClasses.Utils
Imports GalvaVik.Designer
Imports GalvaVik.Designer.ComponentDefinitions
Imports GalvaVik.Designer.ImlParser
Imports GalvaVik.Designer.SchemaManagement
Imports ListItem = System.Web.UI.WebControls.ListItem

Namespace DesignerUI
    Partial Public Class CustomizationParameterSubstitutionStep

#Region "Database related variables/methods"
        ''' <summary>
        ''' Wires the embedded FieldSelectorControl's server, database, table and field combos to
        ''' this step's handlers. It is called once from the constructor, after the control exists.
        ''' The handlers then run for every later selection change, including the ones
        ''' lstSubstitutions_SelectedIndexChanged makes in code when it restores a binding.
        ''' </summary>
        Private Sub CustomizeDBTableGrp()
            AddHandler DatabaseTableFieldGroup1.DatabaseGroupTableField.cmbServers.SelectedIndexChanged, AddressOf On_CmbSvr_SelectedIndexChanged
            AddHandler DatabaseTableFieldGroup1.DatabaseGroupTableField.cmbDatabase.SelectedIndexChanged, AddressOf On_CmbDB_SelectedIndexChanged
            AddHandler DatabaseTableFieldGroup1.DatabaseGroupTableField.cmbTable.SelectedIndexChanged, AddressOf On_CmbTable_SelectedIndexChanged
            AddHandler DatabaseTableFieldGroup1.FieldSelectorComboBoxField.SelectedIndexChanged, AddressOf On_CmbField_SelectedIndexChanged
        End Sub

        ''' <summary>
        ''' Drops the current variable's binding when the database combo shows its placeholder or
        ''' has no selection, so a variable stays bound only while a real database is chosen.
        ''' Choosing a real database changes nothing here. The placeholder test uppercases both
        ''' sides, so it matches regardless of case.
        ''' </summary>
        Private Sub On_CmbDB_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
            Dim selectedDatabase As RichListItem = CType(DatabaseTableFieldGroup1.DatabaseGroupTableField.cmbDatabase.SelectedItem, RichListItem)
            If IsNothing(selectedDatabase) = False Then
                If StringUtils.InvariantUCase(selectedDatabase.Value).Equals(StringUtils.InvariantUCase("<Please select a database>")) Then
                    RemoveFromSubstitution(GetCurrentKey())
                End If
            Else
                RemoveFromSubstitution(GetCurrentKey())
            End If
        End Sub

        ''' <summary>
        ''' Applies the same rule as On_CmbDB_SelectedIndexChanged to the server combo: a
        ''' placeholder or empty selection unbinds the current variable, and a real server leaves
        ''' the bindings alone.
        ''' </summary>
        Private Sub On_CmbSvr_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
            Dim selectedServer As RichListItem = CType(DatabaseTableFieldGroup1.DatabaseGroupTableField.cmbServers.SelectedItem, RichListItem)
            If IsNothing(selectedServer) = False Then
                If StringUtils.InvariantUCase(selectedServer.Value).Equals(StringUtils.InvariantUCase("<Please select a server>")) Then
                    RemoveFromSubstitution(GetCurrentKey())
                End If
            Else
                RemoveFromSubstitution(GetCurrentKey())
            End If
        End Sub

        ''' <summary>
        ''' For a TableName variable, a selected table is bound at once through
        ''' UpdateSubsitutionBindings, which itself flags placeholder server, database or table
        ''' choices as errors and unbinds. For any other variable type, the table combo only
        ''' unbinds, and only when it falls back to its placeholder or has no selection.
        ''' </summary>
        Private Sub On_CmbTable_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
            Dim cs As CodeSubstitution = GetCurrentSubstitution()
            If cs.TypeParam = "TableName" Then
                Dim selectedTableInfo As RichListItem = CType(DatabaseTableFieldGroup1.DatabaseGroupTableField.cmbTable.SelectedItem, RichListItem)
                If IsNothing(selectedTableInfo) = False Then
                    UpdateSubsitutionBindings(DatabaseTableFieldGroup1.DatabaseGroupTableField.cmbTable, GetCurrentSubstitution())
                End If
            Else
                Dim selectedTableInfo As RichListItem = CType(DatabaseTableFieldGroup1.DatabaseGroupTableField.cmbTable.SelectedItem, RichListItem)
                If IsNothing(selectedTableInfo) = False Then
                    If StringUtils.InvariantUCase(selectedTableInfo.Value).Equals(StringUtils.InvariantUCase("<Please select a table>")) Then
                        RemoveFromSubstitution(GetCurrentKey())
                    End If
                Else
                    RemoveFromSubstitution(GetCurrentKey())
                End If
            End If
        End Sub

        ''' <summary>
        ''' Only FieldName variables react. A selected field goes through UpdateSubsitutionBindings,
        ''' which treats a placeholder field, server, database or table as an error and removes the
        ''' binding. When no item is selected, Finish is switched off directly instead.
        ''' </summary>
        Private Sub On_CmbField_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
            Dim cs As CodeSubstitution = GetCurrentSubstitution()
            If cs.TypeParam = "FieldName" Then
                Dim selectedFieldInfo As RichListItem = CType(DatabaseTableFieldGroup1.FieldSelectorComboBoxField.SelectedItem, RichListItem)
                If IsNothing(selectedFieldInfo) = False AndAlso Not StringUtils.InvariantUCase(selectedFieldInfo.Value).Equals("<Please select a field>") Then
                    UpdateSubsitutionBindings(DatabaseTableFieldGroup1.FieldSelectorComboBoxField, GetCurrentSubstitution())
                Else
                    EnableFinishStep(False)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Removal is guarded by ContainsKey, so removing a variable that was never bound, or the
        ''' empty key, does nothing.
        ''' </summary>
        Private Sub RemoveFromSubstitution(ByVal key As String)
            If SubstitutionBindings.ContainsKey(key) Then
                SubstitutionBindings.Remove(key)
            End If
        End Sub

        ''' <summary>
        ''' Returns the value of the selected lstSubstitutions entry, which is the variable's
        ''' NameParam and the key used in SubstitutionBindings, or "" when nothing is selected. The
        ''' entry's text changes to "Name = value" after binding, but its value never changes, so
        ''' keys stay stable.
        ''' </summary>
        Private Function GetCurrentKey() As String
            Dim key As String = ""
            Dim li As ListItem = CType(Me.lstSubstitutions.SelectedItem, ListItem)
            If Not IsNothing(li) Then
                key = li.Value
            End If
            Return key
        End Function

        ''' <summary>
        ''' Prepares the database group for a TableName variable by hiding the field controls,
        ''' putting the variable's description into the table info tip and enabling the server,
        ''' database and table combos.
        ''' </summary>
        Private Sub TableNameSelected(ByVal tableInfo As String)
            Dim isNothingItem As Boolean
            Dim selectedTableInfo As RichListItem = CType(DatabaseTableFieldGroup1.DatabaseGroupTableField.cmbTable.SelectedItem, RichListItem)

            ' Hashtable returns Nothing for an absent key, so isNothingItem is True for a variable
            ' that has never been bound.
            isNothingItem = IsNothing(SubstitutionBindings(GetCurrentKey()))

            ' Auto-binds when the variable is unbound, or when its stored binding has no
            ' connection, provided the table combo already shows a real table. A binding that
            ' already carries a connection is left as it is.
            If isNothingItem OrElse _
                IsNothing(CType(SubstitutionBindings(GetCurrentKey()), SubstitutionVariableInformation).Connection) Then
                If IsNothing(selectedTableInfo) = False Then
                    If StringUtils.InvariantUCase(selectedTableInfo.Value).Equals(StringUtils.InvariantUCase("<Please select a table>")) = False Then
                        UpdateSubsitutionBindings(DatabaseTableFieldGroup1.DatabaseGroupTableField.cmbTable, GetCurrentSubstitution())
                    End If
                End If
            End If

            DatabaseTableFieldGroup1.FieldLabelField.Visible = False
            DatabaseTableFieldGroup1.FieldInfoTipField.Visible = False
            DatabaseTableFieldGroup1.DatabaseGroupTableField.InfoTipServer.InfoText = "Select a server."
            DatabaseTableFieldGroup1.DatabaseGroupTableField.InfoTipDatabase.InfoText = "Select a database."
            DatabaseTableFieldGroup1.DatabaseGroupTableField.InfoTipTable.InfoText = tableInfo
            DatabaseTableFieldGroup1.FieldSelectorComboBoxField.Visible = False

            DatabaseTableFieldGroup1.DatabaseGroupTableField.cmbServers.Enabled = True
            DatabaseTableFieldGroup1.DatabaseGroupTableField.cmbDatabase.Enabled = True
            DatabaseTableFieldGroup1.DatabaseGroupTableField.cmbTable.Enabled = True
        End Sub

        ''' <summary>
        ''' With exactly two entries the second one is selected directly; with any other count the
        ''' field placeholder is selected by its text through SelectField.
        ''' </summary>
        Private Sub ResetFieldDropDown()
            If DatabaseTableFieldGroup1.FieldSelectorComboBoxField.Items.Count = 2 Then
                DatabaseTableFieldGroup1.FieldSelectorComboBoxField.SelectedIndex = 1
            Else
                DatabaseTableFieldGroup1.SelectField("<Please select a field>")
            End If
        End Sub

        ''' <summary>
        ''' Prepares the group for a FieldName variable. The field combo is reset only when the
        ''' variable is unbound, so an earlier choice survives. The field label, info tip and combo
        ''' are then shown with the description, and server, database and table are enabled.
        ''' </summary>
        Private Sub FieldNameSelected(ByVal fieldInfo As String)
            If IsNothing(SubstitutionBindings(GetCurrentKey())) Then
                ResetFieldDropDown()
            End If

            DatabaseTableFieldGroup1.FieldLabelField.Visible = True
            DatabaseTableFieldGroup1.FieldInfoTipField.Visible = True
            DatabaseTableFieldGroup1.FieldInfoTipField.InfoText = fieldInfo
            DatabaseTableFieldGroup1.FieldSelectorComboBoxField.Visible = True

            DatabaseTableFieldGroup1.DatabaseGroupTableField.cmbServers.Enabled = True
            DatabaseTableFieldGroup1.DatabaseGroupTableField.cmbDatabase.Enabled = True
            DatabaseTableFieldGroup1.DatabaseGroupTableField.cmbTable.Enabled = True
        End Sub

#End Region

#Region "Variables/Methods for List of substitutions"
        ''' <summary>
        ''' Maps variable name to SubstitutionVariableInformation. It is replaced with a new
        ''' Hashtable in OnLoad, when OnShowStep sees a different customization file, and when no
        ''' customization is present.
        ''' </summary>
        Public Property SubstitutionBindings() As Hashtable
            Get
                Return _substitutionBindings
            End Get
            Set(ByVal value As Hashtable)
                _substitutionBindings = value
            End Set
        End Property

        ''' <summary>
        ''' Holds the compositor of the control named by
        ''' CustomizationWizardDialog.Instance.RecordControlName. SetRecordTableCompositor sets it,
        ''' and GetRecordTableControlClass reads it to choose a default class.
        ''' </summary>
        Public Property RecordTableControl() As ComponentAttributeGroup
            Get
                Return _recordTableControlClassName
            End Get
            Set(ByVal value As ComponentAttributeGroup)
                _recordTableControlClassName = value
            End Set
        End Property

        ''' <summary>
        ''' Holds the serializer that turned the parsed page into an XML node tree; it is replaced
        ''' each time InitializeHtmlRootNode succeeds.
        ''' </summary>
        Private Property XmlSerializer() As IsdXmlSerializer
            Get
                Return _XmlSerializer
            End Get
            Set(ByVal value As IsdXmlSerializer)
                _XmlSerializer = value
            End Set
        End Property

        ''' <summary>
        ''' Holds the namespace manager that resolves the ImlNameSpace prefix in every XPath query
        ''' of the Find helpers. It is built from the current document's name table, so it is
        ''' rebuilt together with finalRootElement.
        ''' </summary>
        Private Property ImlNamespaceManager() As XmlNamespaceManager
            Get
                Return _NameSpaceMgr
            End Get
            Set(ByVal value As XmlNamespaceManager)
                _NameSpaceMgr = value
            End Set
        End Property

        ''' <summary>
        ''' Looks up the compositor only when a record control name is set and the component
        ''' definition has a compositor by that name. In every other case RecordTableControl keeps
        ''' whatever it held before, including a value from an earlier showing of the step.
        ''' </summary>
        Private Sub SetRecordTableCompositor()
            If CustomizationWizardDialog.Instance.RecordControlName <> "" Then
                Dim compositorExists As Boolean = _
                    CustomizationWizardDialog.Instance.ComponentDefinition.IsCompositorExisting(CustomizationWizardDialog.Instance.RecordControlName)
                If compositorExists Then
                    Dim recTblCompositor As ComponentAttributeGroup = CustomizationWizardDialog.Instance.ComponentDefinition.GetCompositor(CustomizationWizardDialog.Instance.RecordControlName)
                    RecordTableControl = recTblCompositor
                End If
            End If
        End Sub

        ''' <summary>
        ''' Chooses the default class for the record/table class lists. For a compositor whose Type
        ''' is "Record", the control class name is returned whatever isRecordControl says. For any
        ''' other type, isRecordControl True gives the item-template record control id and False
        ''' gives the control class name. With no compositor the result is "".
        ''' </summary>
        Private Function GetRecordTableControlClass(ByVal isRecordControl As Boolean) As String
            If RecordTableControl IsNot Nothing Then
                If RecordTableControl.GetAttribute("Type") = "Record" Then
                    Return NamingPolicy.GetControlClassName(CustomizationWizardDialog.Instance.RecordControlName)
                Else
                    If isRecordControl Then
                        Return NamingPolicy.GetItemTemplateRecordControlId(CustomizationWizardDialog.Instance.RecordControlName)
                    Else
                        Return NamingPolicy.GetControlClassName(CustomizationWizardDialog.Instance.RecordControlName)
                    End If
                End If
            End If
            Return ""
        End Function

        ''' <summary>
        ''' Builds the step in a fixed order. The field selector is created and starts populating
        ''' before InitializeComponent. Afterwards it is placed into its panel, the syntax document
        ''' is configured, and finally its combos are wired to this step's handlers.
        ''' </summary>
        Public Sub New()
            Me.PreInitializeCertainComponents()

            'This call is required by the Windows Form Designer.
            InitializeComponent()

            'Add any initialization after the InitializeComponent() call.
            Me.PostInitializeCertainComponents()

            Dim ignoredOutFileInfo As DirectoryInfo = Nothing
            Me.SetSyntaxFile(ignoredOutFileInfo, Me.SyntaxDocument1)

            ' Call function to customize what happens when events are fired for the DBTblGrp
            CustomizeDBTableGrp()
        End Sub

        ''' <summary>
        ''' Creates the FieldSelectorControl and starts its population through
        ''' StartPopulatingDBTblFldGrp before the designer-generated setup runs.
        ''' </summary>
        Private Sub PreInitializeCertainComponents()
            DatabaseTableFieldGroup1 = New FieldSelectorControl()
            DatabaseTableFieldGroup1.StartPopulatingDBTblFldGrp()
        End Sub

        ''' <summary>
        ''' Layout is suspended while the selector is added at the panel origin with a fixed 448 by
        ''' 104 size. It is then resumed with False, so no immediate layout pass is forced.
        ''' </summary>
        Private Sub PostInitializeCertainComponents()
            Me.pnlDatabaseTableFieldGrp.SuspendLayout()
            Me.OpenFileDialog.Title = "Select the file"
            Me.pnlDatabaseTableFieldGrp.Controls.Add(Me.DatabaseTableFieldGroup1)
            Me.DatabaseTableFieldGroup1.Location = New System.Drawing.Point(0, 0)
            Me.DatabaseTableFieldGroup1.Name = "DatabaseTableFieldGroup1"
            Me.DatabaseTableFieldGroup1.Size = New System.Drawing.Size(448, 104)
            Me.DatabaseTableFieldGroup1.TabIndex = 0
            Me.pnlDatabaseTableFieldGrp.ResumeLayout(False)
        End Sub

        ''' <summary>
        ''' Starts each load with an empty binding table and remembers the dialog's current
        ''' customization. OnShowStep compares that customization's FilePath with the dialog's to
        ''' detect a switch and discard old bindings.
        ''' </summary>
        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            'Create a new instance of the SubstitutionBindings
            SubstitutionBindings = New Hashtable()

            'Set the Syntax Box Properties here
            SetUpSyntaxBox()

            _currentCustomization = CustomizationWizardDialog.Instance.Customization
        End Sub

        ''' <summary>
        ''' Assigns this step's editor to the base SyntaxBoxControl property before find is enabled
        ''' for it.
        ''' </summary>
        Private Sub SetUpSyntaxBox()
            Me.SyntaxBoxControl = Me.SyntaxBoxControl1
            Me.EnableSyntaxBoxFind()
        End Sub

        ''' <summary>
        ''' Every control and filter lookup starts from this node. It keeps its last value when
        ''' InitializeHtmlRootNode finds no markup path.
        ''' </summary>
        Public finalRootElement As XmlNode ' The final root node of the Html.

        ''' <summary>
        ''' Empties the substitution list, the value list, the control, table and field combos, and
        ''' the description. It returns False instead of throwing if any clear fails; OnShowStep
        ''' does not look at the result.
        ''' </summary>
        Private Function InitializeControls() As Boolean
            Try
                Me.lstSubstitutions.Items.Clear()
                Me.lbxSubstitutionValues.Items.Clear()
                lblDescription.Text = ""
                Me.cmbChildControl.Items.Clear()
                Me.cmbParentControl.Items.Clear()
                Me.cmbField.Items.Clear()
                Me.cmbTable.Items.Clear()
                Me.lbxSubstitutionValues.Items.Clear()
            Catch ex As Exception
                Return False
            End Try
            Return True
        End Function

        ''' <summary>
        ''' Rebuilds the step each time it is shown. It refreshes the record/table compositor,
        ''' clears all lists, refills the variable list and chooses panel visibility and
        ''' description. It then reloads the code preview when needed and re-evaluates Finish.
        ''' </summary>
        Public Overrides Sub OnShowStep(ByVal e As TSWizards.ShowStepEventArgs)
            Dim currentWizard As CustomizationWizard = CType(Me.Wizard, CustomizationWizard)
            ' This flag is set on the CustomizationWizard type itself, not on the currentWizard
            ' instance.
            CustomizationWizard.SkipFirstStep = True

            ' Need to get the record/table control's compositor in order to
            ' populate the controls and tables corresponding to the record/table control
            SetRecordTableCompositor()

            InitializeControls()

            If CustomizationWizardDialog.Instance.Customization IsNot Nothing Then
                ' A different FilePath means a different customization file, so bindings from the
                ' previous one are discarded. The same file keeps its bindings across re-showings
                ' of the step.
                If _currentCustomization.FilePath <> CustomizationWizardDialog.Instance.Customization.FilePath Then
                    _currentCustomization = CustomizationWizardDialog.Instance.Customization
                    SubstitutionBindings = New Hashtable()
                End If

                For Each cSubstitution As CodeSubstitution In CustomizationWizardDialog.Instance.Customization.Substitutions
                    ' A substitution is listed when it names no framework, or when it names the
                    ' current FrameworkVersion, compared case-insensitively. Each entry uses
                    ' NameParam for both its text and its value.
                    If IsNothing(cSubstitution.Framework) OrElse _
                        StringUtils.InvariantUCase(cSubstitution.Framework).Equals(StringUtils.InvariantUCase(DesignerApplicationSettings.Current.FrameworkVersion.ToString())) Then
                        Me.lstSubstitutions.Items.Add(New ListItem(cSubstitution.NameParam, cSubstitution.NameParam))
                    End If
                Next
            Else
                SubstitutionBindings = New Hashtable()
            End If

            ' With no listed variables, the work panels are hidden and Next and Finish are both
            ' enabled, since there is nothing to bind.
            If Me.lstSubstitutions.Items.Count = 0 Then
                pnlMain.Visible = False
                lblSubstitutionsLabel.Visible = False
                pnlCode.Visible = False
                Me.StepDescription = "There are no variable substitutions for this customization."
                ' Next button will remain enabled so user can press it.
                Wizard.NextEnabled = True
                EnableFinishStep(True)
            Else
                If Me.lstSubstitutions.Items.Count > 0 Then
                    ' Selecting the first entry raises lstSubstitutions.SelectedIndexChanged,
                    ' which fills the value panel for that variable and restores its binding, if
                    ' any.
                    Me.lstSubstitutions.SelectedIndex = 0
                End If
                pnlMain.Visible = True
                lblSubstitutionsLabel.Visible = True
                pnlCode.Visible = True

                Me.StepDescription = "Select parameter substitutions for this customization."
            End If

            ' The raw code is reloaded when no preselection has marked the code as updated, when
            ' no file has been loaded yet, or when the customization file changed. Otherwise the
            ' preview keeps the text produced by earlier substitutions. _customizationName records
            ' which file was loaded.
            If CustomizationWizardDialog.Instance.Customization IsNot Nothing AndAlso _
                (_codeUpdated = False OrElse _
                _customizationName = "" OrElse _
                CustomizationWizardDialog.Instance.Customization.FilePath <> _customizationName) Then
                Dim customizationCode As String = _
                    CustomizationWizardDialog.CollectCodeFragments(CustomizationWizardDialog.Instance.Customization, False)

                Me.SyntaxDocument1.Text = customizationCode
                _customizationName = CustomizationWizardDialog.Instance.Customization.FilePath
            End If

            ' This compares against the variables listed for the current framework. Finish stays
            ' off until that many bindings exist.
            EnableFinishStep(SubstitutionBindings.Count >= Me.lstSubstitutions.Items.Count)
        End Sub

        ''' <summary>
        ''' Finds the CodeSubstitution whose NameParam matches the selected entry's value, ignoring
        ''' case, or returns Nothing when none matches. It searches all substitutions of the
        ''' customization, not only those listed for the current framework.
        ''' </summary>
        Private Function GetCurrentSubstitution() As CodeSubstitution
            Dim li As ListItem = CType(Me.lstSubstitutions.SelectedItem, ListItem)
            For Each cs As CodeSubstitution In CustomizationWizardDialog.Instance.Customization.Substitutions
                If StringUtils.InvariantLCase(cs.NameParam) = StringUtils.InvariantLCase(li.Value) Then
                    Return cs
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Parses the page file at HtmlFilePath, serializes it to XML and builds a namespace
        ''' manager for the ImlNameSpace prefix. It returns False without touching finalRootElement
        ''' when no path is set. It is called again on every selection of a control, filter or class
        ''' variable, so the markup is re-read each time.
        ''' </summary>
        Private Function InitializeHtmlRootNode() As Boolean
            Dim htmlFileInfo As String
            Dim parser As New FastImlParser()

            htmlFileInfo = CustomizationWizardDialog.Instance.HtmlFilePath
            If htmlFileInfo IsNot Nothing Then
                Dim m_Root As IsdRootElement = parser.ParseFile(htmlFileInfo)

                XmlSerializer = New IsdXmlSerializer()
                finalRootElement = XmlSerializer.Visit(m_Root)

                'Create a namespace manager.
                ImlNamespaceManager = New XmlNamespaceManager(finalRootElement.OwnerDocument.NameTable)
                ' XPath prefixes resolve only through a namespace manager, so the ImlNameSpace
                ' prefix is mapped here to the serializer's namespace URI. All the Find helpers
                ' pass this manager.
                ImlNamespaceManager.AddNamespace(ImlNameSpace, IsdXmlSerializer.NameSpaceUri)

                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' This overload uses the step's own namespace manager, so it works only after
        ''' InitializeHtmlRootNode has succeeded.
        ''' </summary>
        Private Function FindElement(ByVal parent As XmlNode, ByVal type As String, ByVal name As String) As XmlElement
            Return FindElement(parent, type, name, ImlNamespaceManager)
        End Function

        ''' <summary>
        ''' This prefix starts every element and NAME attribute in the XPath strings built below,
        ''' and InitializeHtmlRootNode registers it.
        ''' </summary>
        Public Const ImlNameSpace As String = "GEN" ' HTML Customization NameSpace

        Public Function FindElements(ByVal parent As XmlNode, ByVal type As String, ByVal name As String, ByVal nameSpaceMgr As XmlNamespaceManager) As XmlNodeList
            Dim xpath As String = ".//" & ImlNameSpace & ":" & StringUtils.InvariantUCase(type.ToUpper())
            If name IsNot Nothing AndAlso name.Trim() <> "" Then
                xpath = xpath & "[@" & ImlNameSpace & ":NAME='" & name & "']"
            End If
            Return parent.SelectNodes(xpath, nameSpaceMgr)
        End Function

        ''' <summary>
        ''' Uses the same XPath as FindElements but returns only the first match in document order,
        ''' cast to XmlElement, or Nothing when nothing matches.
        ''' </summary>
        Public Function FindElement(ByVal parent As XmlNode, ByVal type As String, ByVal name As String, ByVal nameSpaceMgr As XmlNamespaceManager) As XmlElement
            Dim xpath As String = ".//" & ImlNameSpace & ":" & StringUtils.InvariantUCase(type.ToUpper())
            If name IsNot Nothing AndAlso name.Trim() <> "" Then
                xpath = xpath & "[@" & ImlNameSpace & ":NAME='" & name & "']"
            End If
            Return CType(parent.SelectSingleNode(xpath, nameSpaceMgr), XmlElement)
        End Function

        ''' <summary>
        ''' An empty type matches any element in the ImlNameSpace namespace, through ".//GEN:*". A
        ''' non-empty type narrows the query to that uppercased element name, and a non-blank name
        ''' adds the NAME predicate. The first match or Nothing is returned.
        ''' </summary>
        Public Function FindNode(ByVal parent As XmlNode, ByVal type As String, ByVal name As String, ByVal nameSpaceMgr As XmlNamespaceManager) As XmlNode
            Dim xpath As String = ".//" & ImlNameSpace & ":*"
            If Not (type.Equals("")) Then
                xpath = ".//" & ImlNameSpace & ":" & StringUtils.InvariantUCase(type.ToUpper())
            End If
            If name IsNot Nothing AndAlso name.Trim() <> "" Then
                xpath = xpath & "[@" & ImlNameSpace & ":NAME='" & name & "']"
            End If
            Return parent.SelectSingleNode(xpath, nameSpaceMgr)
        End Function

        ''' <summary>
        ''' Returns every descendant element in the ImlNameSpace namespace, optionally limited to
        ''' one NAME; with name "" it returns all such elements below parent.
        ''' </summary>
        Public Function FindAllElements(ByVal parent As XmlNode, ByVal name As String, ByVal nameSpaceMgr As XmlNamespaceManager) As XmlNodeList
            Dim xpath As String = ".//" & ImlNameSpace & ":*"
            If name IsNot Nothing AndAlso name.Trim() <> "" Then
                xpath = xpath & "[@" & ImlNameSpace & ":NAME='" & name & "']"
            End If
            Return parent.SelectNodes(xpath, nameSpaceMgr)
        End Function

        ''' <summary>
        ''' Rejects the local names TEMPLATE and GROUP and accepts everything else. The comparison
        ''' is case-sensitive against uppercase, the same form the XPath queries use for element
        ''' names.
        ''' </summary>
        Public Function IsValidRecordControlElement(ByVal type As String) As Boolean
            Dim elementType As String = type
            If elementType = "Template".ToUpper() OrElse _
                elementType = "Group".ToUpper() Then
                Return False
            End If
            Return True
        End Function

#End Region

        ''' <summary>
        ''' Lists FieldValue attribute groups that carry both a Table and a Field attribute. The
        ''' text reads "Name (Table.Field)" while the value, which becomes the bound value, is only
        ''' Name. For example, Name "Price", Table "Items" and Field "Cost" give text "Price
        ''' (Items.Cost)" and value "Price".
        ''' </summary>
        Private Sub ShowAvailableFieldValues()
            SetVisibilityForSubstitutionValues(SubstitutionValuePanelTypes.SubstitutionValuesListBox)
            Me.lbxSubstitutionValues.Items.Clear()
            For Each attrGroup As ComponentAttributeGroup In CustomizationWizardDialog.Instance.ComponentDefinition.GetAttributeGroups().Values
                If attrGroup.GetAttribute("Type") = "FieldValue" AndAlso _
                    attrGroup.IsAttributePresent("Table") AndAlso _
                    attrGroup.IsAttributePresent("Field") Then
                    Dim tableFieldInfo As String = " (" & attrGroup.GetAttribute("Table") & _
                        "." & attrGroup.GetAttribute("Field") & ")"

                    Dim newItem As New ListItem(attrGroup.GetAttribute("Name") & tableFieldInfo, attrGroup.GetAttribute("Name"))
                    Me.lbxSubstitutionValues.Items.Add(newItem)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Shows the file browse panel and puts the file already bound to the current variable, if
        ''' any, into its label, so returning to a File variable displays the earlier pick. The
        ''' additional description is shown when given and cleared otherwise.
        ''' </summary>
        Private Sub EnableFileBrowsePanel(ByVal additionalDesc As String)
            SetVisibilityForSubstitutionValues(SubstitutionValuePanelTypes.OpenFileDialog)
            Me.lblBrowsedFileInfo.Text = ""
            Dim svi As SubstitutionVariableInformation = _
                CType(Me.SubstitutionBindings(Me.lstSubstitutions.SelectedItem.value), SubstitutionVariableInformation)
            If svi IsNot Nothing Then
                Dim browserFileInfo As String = svi.SubstitutionValue
                Me.lblBrowsedFileInfo.Text = browserFileInfo
            End If
            If Not IsNothing(additionalDesc) Then
                lblAdditionalDesc.Text = additionalDesc
            Else
                lblAdditionalDesc.Text = ""
            End If
        End Sub

        ''' <summary>
        ''' Lists attribute groups of Type "Table" as "Name (Table)", with Name as the value.
        ''' </summary>
        Private Sub ShowAvailableTableComponents()
            SetVisibilityForSubstitutionValues(SubstitutionValuePanelTypes.SubstitutionValuesListBox)
            Me.lbxSubstitutionValues.Items.Clear()
            For Each attrGroup As ComponentAttributeGroup In CustomizationWizardDialog.Instance.ComponentDefinition.GetAttributeGroups().Values
                If attrGroup.GetAttribute("Type") = "Table" Then
                    Dim tableName As String = " (" & attrGroup.GetAttribute("Table") & ")"
                    Dim newItem As New ListItem(attrGroup.GetAttribute("Name") & tableName, attrGroup.GetAttribute("Name"))
                    Me.lbxSubstitutionValues.Items.Add(newItem)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Lists FieldSort and Literal groups. The "(Table.Field)" suffix is added only when both
        ''' passthrough attributes exist, using their resolved values; groups without them show just
        ''' the name.
        ''' </summary>
        Private Sub ShowAvailableFieldLabels()
            SetVisibilityForSubstitutionValues(SubstitutionValuePanelTypes.SubstitutionValuesListBox)
            Me.lbxSubstitutionValues.Items.Clear()
            For Each attrGroup As ComponentAttributeGroup In CustomizationWizardDialog.Instance.ComponentDefinition.GetAttributeGroups().Values
                If attrGroup.GetAttribute("Type") = "FieldSort" OrElse _
                    attrGroup.GetAttribute("Type") = "Literal" Then
                    Dim tableFieldInfo As String = ""
                    If attrGroup.IsPassthroughAttributePresent("Table") AndAlso _
                        attrGroup.IsPassthroughAttributePresent("Field") Then
                        tableFieldInfo = " (" & attrGroup.GetRawPassthroughAttributeValueWithType("Table", True).GetResolvedValue(True) & _
                            "." & attrGroup.GetRawPassthroughAttributeValueWithType("Field", True).GetResolvedValue(True) & ")"
                    End If

                    Dim newItem As New ListItem(attrGroup.GetAttribute("Name") & tableFieldInfo, attrGroup.GetAttribute("Name"))
                    Me.lbxSubstitutionValues.Items.Add(newItem)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Lists Button attribute groups by name. When the dialog already carries a control name,
        ''' the matching entry is preselected, which raises the list's SelectedIndexChanged and
        ''' binds it at once. _codeUpdated is then set, so the next OnShowStep for the same file
        ''' keeps the substituted preview.
        ''' </summary>
        Private Sub ShowAvailableButtons()
            SetVisibilityForSubstitutionValues(SubstitutionValuePanelTypes.SubstitutionValuesListBox)
            Me.lbxSubstitutionValues.Items.Clear()
            For Each attrGroup As ComponentAttributeGroup In CustomizationWizardDialog.Instance.ComponentDefinition.GetAttributeGroups().Values
                Dim attrType As String = attrGroup.GetAttribute("Type")
                Dim attrName As String = attrGroup.GetAttribute("Name")
                If attrGroup.GetAttribute("Type") = "Button" Then
                    Dim newItem As New ListItem(attrGroup.GetAttribute("Name"), attrGroup.GetAttribute("Name"))
                    Me.lbxSubstitutionValues.Items.Add(newItem)
                End If
            Next

            If CustomizationWizardDialog.Instance.ControlName <> "" Then
                Me.lbxSubstitutionValues.SelectedIndex = FindItemWithValue(Me.lbxSubstitutionValues, CustomizationWizardDialog.Instance.ControlName)
                _codeUpdated = True
            End If
        End Sub

        ''' <summary>
        ''' Without parsed markup the list stays empty; otherwise each attribute group that has both
        ''' a Name and a Type is offered by its name.
        ''' </summary>
        Private Sub ShowAvailableControls(ByVal htmlExists As Boolean)
            SetVisibilityForSubstitutionValues(SubstitutionValuePanelTypes.SubstitutionValuesListBox)
            Me.lbxSubstitutionValues.Items.Clear()
            If htmlExists Then
                For Each attrGroup As ComponentAttributeGroup In CustomizationWizardDialog.Instance.ComponentDefinition.GetAttributeGroups().Values
                    If attrGroup.IsAttributePresent("Name") AndAlso _
                        attrGroup.IsAttributePresent("Type") Then
                        Dim newItem As New ListItem(attrGroup.GetAttribute("Name"), attrGroup.GetAttribute("Name"))
                        Me.lbxSubstitutionValues.Items.Add(newItem)
                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' Fills the parent and child control combos for a control pick. Parents are built only
        ''' while the controls panel is hidden and the parent combo is empty: first records, when
        ''' isRecordControl, then tables, each only if it has a compositor. The suppression flag
        ''' keeps the parent combo's change handler from rebuilding children during the fill.
        ''' Finally the child combo is set to the bound value or the placeholder.
        ''' </summary>
        Private Sub ShowAvailableRecordTableControls(ByVal isRecordControl As Boolean, ByVal htmlExists As Boolean, ByVal contType As ControlType)
            If htmlExists Then
                If Not pnlControlsSelector.Visible Then
                    If cmbParentControl.Items.Count < 1 Then
                        _supressChildControlListRefresh = True
                        cmbParentControl.Items.Clear()
                        cmbParentControl.Items.Add(New ListItem(PLEASE_SELECT_STRING))
                        If isRecordControl Then
                            Dim recordElements As XmlNodeList = FindElements(finalRootElement, "Record", "", ImlNamespaceManager)
                            For index As Integer = 0 To recordElements.Count - 1
                                Dim currentRecordNode As XmlNode = recordElements.Item(index)
                                Dim currentName As String = currentRecordNode.Attributes(ImlNameSpace & ":NAME").Value
                                Dim compositorExists As Boolean = _
                                    CustomizationWizardDialog.Instance.ComponentDefinition.IsCompositorExisting(currentName)
                                If compositorExists Then
                                    Dim li As New ListItem(currentName, currentName)
                                    cmbParentControl.Items.Add(li)
                                End If
                            Next
                        End If

                        Dim tableElements As XmlNodeList = FindElements(finalRootElement, "Table", "", ImlNamespaceManager)
                        For index As Integer = 0 To tableElements.Count - 1
                            Dim currentTableNode As XmlNode = tableElements.Item(index)
                            Dim currentName As String = currentTableNode.Attributes(ImlNameSpace & ":NAME").Value
                            Dim compositorExists As Boolean = _
                                CustomizationWizardDialog.Instance.ComponentDefinition.IsCompositorExisting(currentName)
                            If compositorExists Then
                                Dim itemValue As String = currentName
                                ' For record controls, a table entry shows the item-template
                                ' record control id while its value stays the table name. The
                                ' child list is therefore still looked up by the table's NAME
                                ' attribute.
                                If isRecordControl Then
                                    itemValue = NamingPolicy.GetItemTemplateRecordControlId(currentName)
                                End If
                                Dim li As New ListItem(itemValue, currentName)
                                cmbParentControl.Items.Add(li)
                            End If
                        Next

                        ' A preset record control name selects that parent. Otherwise the
                        ' placeholder is selected and the child combo is disabled until a parent
                        ' is chosen.
                        If Not CustomizationWizardDialog.Instance.RecordControlName.Equals("") Then
                            BinderUtils.SetSelectedItemValue(cmbParentControl, CustomizationWizardDialog.Instance.RecordControlName, False)
                        Else
                            BinderUtils.SetSelectedItemValue(cmbParentControl, PLEASE_SELECT_STRING, False)
                            Me.cmbChildControl.Enabled = False
                            Me.lblChildControlLabel.Enabled = False
                        End If

                        ' Children are filled here explicitly because the suppression flag keeps
                        ' the change handler from doing it.
                        PopulateChildControlList(cmbParentControl.SelectedItem.value, contType)

                        _supressChildControlListRefresh = False
                    End If
                    SetVisibilityForSubstitutionValues(SubstitutionValuePanelTypes.ControlsPanel)
                End If

                Dim svi As SubstitutionVariableInformation = _
                    CType(Me.SubstitutionBindings(Me.lstSubstitutions.SelectedItem.value), SubstitutionVariableInformation)
                If svi Is Nothing Then
                    BinderUtils.SetSelectedItemValue(cmbChildControl, PLEASE_SELECT_STRING, False)
                Else
                    Dim controlInfo As String = svi.SubstitutionValue
                    BinderUtils.SetSelectedItemValue(cmbChildControl, controlInfo, False)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Fills the value list with control class names found in the markup: record classes when
        ''' isRecordControl, then table classes. In record lookups a table contributes its
        ''' item-template record control id instead. Only names that have compositors are offered,
        ''' each with the same text and value.
        ''' </summary>
        Private Sub ShowAvailableRecordTableControlClasses(ByVal isRecordControl As Boolean, ByVal htmlExists As Boolean)
            SetVisibilityForSubstitutionValues(SubstitutionValuePanelTypes.SubstitutionValuesListBox)
            Me.lbxSubstitutionValues.Items.Clear()
            Dim controlKind As String = "table"
            If htmlExists Then
                If isRecordControl Then
                    controlKind = "record"
                    Dim recordElements As XmlNodeList = FindElements(finalRootElement, "Record", "", ImlNamespaceManager)
                    For index As Integer = 0 To recordElements.Count - 1
                        Dim currentRecordNode As XmlNode = recordElements.Item(index)
                        Dim currentName As String = currentRecordNode.Attributes(ImlNameSpace & ":NAME").Value
                        Dim compositorExists As Boolean = _
                            CustomizationWizardDialog.Instance.ComponentDefinition.IsCompositorExisting(currentName)
                        If compositorExists Then
                            Dim itemValue As String = NamingPolicy.GetControlClassName(currentName)
                            Dim li As New ListItem(itemValue, itemValue)
                            Me.lbxSubstitutionValues.Items.Add(li)
                        End If
                    Next
                End If

                Dim tableElements As XmlNodeList = FindElements(finalRootElement, "Table", "", ImlNamespaceManager)
                For index As Integer = 0 To tableElements.Count - 1
                    Dim currentTableNode As XmlNode = tableElements.Item(index)
                    Dim currentName As String = currentTableNode.Attributes(ImlNameSpace & ":NAME").Value
                    Dim compositorExists As Boolean = _
                        CustomizationWizardDialog.Instance.ComponentDefinition.IsCompositorExisting(currentName)
                    If compositorExists Then
                        Dim itemValue As String = NamingPolicy.GetControlClassName(currentName)
                        If isRecordControl Then
                            itemValue = NamingPolicy.GetItemTemplateRecordControlId(currentName)
                        End If

                        Dim li As New ListItem(itemValue, itemValue)
                        Me.lbxSubstitutionValues.Items.Add(li)
                    End If
                Next
            End If

            ' Preselecting the default class from GetRecordTableControlClass binds it through the
            ' list's change handler. This runs before the informational entry is added, so that
            ' entry is never selected automatically.
            If Me.lbxSubstitutionValues.Items.Count > 0 Then
                Me.lbxSubstitutionValues.SelectedIndex = FindItemWithValue(Me.lbxSubstitutionValues, GetRecordTableControlClass(isRecordControl))
                _codeUpdated = True
            End If

            ' An empty list gets one informational entry whose value is INVALID_VALUE.
            ' UpdateSubsitutionBindings skips that value, so selecting the entry leaves the
            ' variable unbound. For example, with no table markup and isRecordControl False, the
            ' entry reads "There are no tables on this page".
            If Me.lbxSubstitutionValues.Items.Count = 0 Then
                Me.lbxSubstitutionValues.Items.Add(New ListItem("There are no " & controlKind & "s on this page", INVALID_VALUE))
            End If
        End Sub

        ''' <summary>
        ''' Offers FieldFilter and DateFilter groups only when an element of that type and name
        ''' exists in the parsed markup, so filters that are defined but absent from the page are
        ''' left out.
        ''' </summary>
        Private Sub ShowAvailableFilters(ByVal htmlExists As Boolean)
            SetVisibilityForSubstitutionValues(SubstitutionValuePanelTypes.SubstitutionValuesListBox)
            Me.lbxSubstitutionValues.Items.Clear()
            If htmlExists Then
                For Each attrGroup As ComponentAttributeGroup In CustomizationWizardDialog.Instance.ComponentDefinition.GetAttributeGroups().Values
                    If attrGroup.IsAttributePresent("Name") AndAlso _
                        attrGroup.IsAttributePresent("Type") Then
                        If attrGroup.GetAttribute("Type") = "FieldFilter" OrElse _
                            attrGroup.GetAttribute("Type") = "DateFilter" Then
                            Dim filterElement As XmlElement = Me.FindElement(finalRootElement, attrGroup.GetAttribute("Type"), attrGroup.GetAttribute("Name"))
                            If filterElement IsNot Nothing Then
                                Dim newItem As New ListItem(attrGroup.GetAttribute("Name"), attrGroup.GetAttribute("Name"))
                                Me.lbxSubstitutionValues.Items.Add(newItem)
                            End If
                        End If
                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' Lists each currently linked table with only its first character uppercased, so "orders"
        ''' becomes "Orders" and "order_Items" becomes "Order_Items". An empty table name yields an
        ''' empty entry, since the character loop does not run.
        ''' </summary>
        Private Sub ShowAvailableLinkedTables()
            SetVisibilityForSubstitutionValues(SubstitutionValuePanelTypes.SubstitutionValuesListBox)
            Me.lbxSubstitutionValues.Items.Clear()
            For Each tableDef As Designer.SchemaManagement.XmlTableDefinition In GalvaVik.Designer.SchemaManagement.Common.SchemaMgr.GetCurrentlyLinkedTableDefinitions()
                Dim tableName As String = ""
                For charIndex As Integer = 0 To tableDef.TableName.Length - 1
                    'to upper case the first letter of the table name if we are populating table names
                    'the first letter of the table name will be stored as upper in the schema so we need to upper case it it here so that the 
                    'string will match later on
                    If charIndex = 0 Then
                        tableName = tableName & StringUtils.InvariantUCase(tableDef.TableName.Substring(charIndex, 1))
                    Else
                        tableName = tableName & tableDef.TableName.Substring(charIndex, 1)
                    End If
                Next
                Dim newItem As New ListItem(tableName)
                Me.lbxSubstitutionValues.Items.Add(newItem)
            Next
        End Sub

        ''' <summary>
        ''' FieldName variables use the standalone table and field selector panel instead of the
        ''' value list.
        ''' </summary>
        Private Sub ShowAvailableFieldNames()
            ShowTableFieldSelector()
        End Sub

        ''' <summary>
        ''' Lists fixed column type names. Each item is created with text only, and a WebControls
        ''' ListItem reports its text as its value when none is set, so the enum name is what gets
        ''' bound.
        ''' </summary>
        Private Sub ShowAvailableColumnTypes()
            SetVisibilityForSubstitutionValues(SubstitutionValuePanelTypes.SubstitutionValuesListBox)
            Me.lbxSubstitutionValues.Items.Clear()
            Me.lbxSubstitutionValues.Items.Add(New ListItem(BaseColumn.ColumnTypes.Button.ToString()))
            Me.lbxSubstitutionValues.Items.Add(New ListItem(BaseColumn.ColumnTypes.DependentList.ToString()))
            Me.lbxSubstitutionValues.Items.Add(New ListItem(BaseColumn.ColumnTypes.[Date].ToString()))
            Me.lbxSubstitutionValues.Items.Add(New ListItem(BaseColumn.ColumnTypes.DateTime.ToString()))
            Me.lbxSubstitutionValues.Items.Add(New ListItem(BaseColumn.ColumnTypes.JulianDate.ToString()))
            Me.lbxSubstitutionValues.Items.Add(New ListItem(BaseColumn.ColumnTypes.DropDownList.ToString()))
            Me.lbxSubstitutionValues.Items.Add(New ListItem(BaseColumn.ColumnTypes.Float.ToString()))
            Me.lbxSubstitutionValues.Items.Add(New ListItem(BaseColumn.ColumnTypes.ForeignKey.ToString()))
            Me.lbxSubstitutionValues.Items.Add(New ListItem(BaseColumn.ColumnTypes.FileDatabase.ToString()))
            Me.lbxSubstitutionValues.Items.Add(New ListItem(BaseColumn.ColumnTypes.[Boolean].ToString()))
            Me.lbxSubstitutionValues.Items.Add(New ListItem(BaseColumn.ColumnTypes.[Integer].ToString()))
            Me.lbxSubstitutionValues.Items.Add(New ListItem(BaseColumn.ColumnTypes.Text.ToString()))
            Me.lbxSubstitutionValues.Items.Add(New ListItem(BaseColumn.ColumnTypes.RadioList.ToString()))
            Me.lbxSubstitutionValues.Items.Add(New ListItem(BaseColumn.ColumnTypes.[String].ToString()))
            Me.lbxSubstitutionValues.Items.Add(New ListItem(BaseColumn.ColumnTypes.Time.ToString()))
            Me.lbxSubstitutionValues.Items.Add(New ListItem(BaseColumn.ColumnTypes.GUID.ToString()))
            Me.lbxSubstitutionValues.Items.Add(New ListItem(BaseColumn.ColumnTypes.List.ToString()))
            Me.lbxSubstitutionValues.Items.Add(New ListItem(BaseColumn.ColumnTypes.AutoLookupList.ToString()))
            Me.lbxSubstitutionValues.Items.Add(New ListItem(BaseColumn.ColumnTypes.Money.ToString()))
        End Sub

        ''' <summary>
        ''' Lists FieldValue groups whose FieldDisplayStyle is DropDownList, shown as "Name
        ''' (Table.Field)" with Name as the value.
        ''' </summary>
        Private Sub ShowAvailableDropDownListControls()
            SetVisibilityForSubstitutionValues(SubstitutionValuePanelTypes.SubstitutionValuesListBox)
            Me.lbxSubstitutionValues.Items.Clear()
            For Each attrGroup As ComponentAttributeGroup In CustomizationWizardDialog.Instance.ComponentDefinition.GetAttributeGroups().Values
                If attrGroup.GetAttribute("Type") = "FieldValue" AndAlso _
                    attrGroup.GetAttribute("FieldDisplayStyle") = "DropDownList" Then
                    Dim tableFieldInfo As String = " (" & attrGroup.GetAttribute("Table") & _
                        "." & attrGroup.GetAttribute("Field") & ")"

                    Dim newItem As New ListItem(attrGroup.GetAttribute("Name") & tableFieldInfo, attrGroup.GetAttribute("Name"))
                    Me.lbxSubstitutionValues.Items.Add(newItem)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Offers the SpecifiedItems strings of the CodeSubstitution found by the selected variable
        ''' name, each with the same text and value.
        ''' </summary>
        Private Sub ShowSpecifiedItems()
            SetVisibilityForSubstitutionValues(SubstitutionValuePanelTypes.SubstitutionValuesListBox)
            Me.lbxSubstitutionValues.Items.Clear()

            Dim cs As CodeSubstitution = CustomizationWizardDialog.Instance.Customization.GetCodeSubstitution(lstSubstitutions.SelectedItem.value)

            If cs IsNot Nothing Then
                For Each specifiedItem As String In cs.SpecifiedItems
                    Dim newItem As New ListItem(specifiedItem)
                    Me.lbxSubstitutionValues.Items.Add(newItem)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Lists report files. Under framework 2.0, files matching *.rpt from the application
        ''' directory are shown by file name with the full path as value; "C:\App\Sales.rpt" shows
        ''' "Sales.rpt". Otherwise project paths containing ".rpt" in any case are cut to their last
        ''' segment, and only the all-lower or all-upper extension is removed. For example,
        ''' "Reports\Sales.rpt" gives "Sales" as both text and value.
        ''' </summary>
        Private Sub ShowCrystalReportFilesInProject()
            SetVisibilityForSubstitutionValues(SubstitutionValuePanelTypes.SubstitutionValuesListBox)
            Me.lbxSubstitutionValues.Items.Clear()

            Dim cs As CodeSubstitution = CustomizationWizardDialog.Instance.Customization.GetCodeSubstitution(lstSubstitutions.SelectedItem.value)
            If cs IsNot Nothing Then
                Dim REPORT_EXTENSION As String = ".rpt"
                'get the directory
                If ApplicationFunctions.IsFrameWork20() Then
                    Dim al As ArrayList = ApplicationFunctions.GetFilesOfPattern(ApplicationFunctions.GetApplicationDirectory(), "*.rpt", True)
                    For callCntr As Integer = 0 To al.Count - 1
                        Dim fileNameWithFullPath As String = CStr(al(callCntr))
                        Dim justFileName As String = fileNameWithFullPath.Substring(fileNameWithFullPath.LastIndexOf("\") + 1)
                        Dim newItem As New ListItem(justFileName, fileNameWithFullPath)
                        Me.lbxSubstitutionValues.Items.Add(newItem)
                    Next
                Else
                    Dim DOT_SLASH As String = "\"
                    Dim projfile As New VSProjectFile()
                    For Each temp As String In projfile.GetFileRelPaths()
                        If StringUtils.InvariantLCase(temp).IndexOf(REPORT_EXTENSION) > -1 Then
                            Dim filename As String = temp
                            If filename.IndexOf(DOT_SLASH) > -1 Then
                                Dim filenameSegment As String = filename.Substring(filename.LastIndexOf(DOT_SLASH) + 1)
                                filename = filenameSegment
                            End If
                            filename = filename.Replace(StringUtils.InvariantLCase(REPORT_EXTENSION), ""). _
                                Replace(StringUtils.InvariantUCase(REPORT_EXTENSION), "")

                            Dim newItem As New ListItem(filename, filename)
                            Me.lbxSubstitutionValues.Items.Add(newItem)
                        End If
                    Next
                End If
            End If
        End Sub

        ''' <summary>
        ''' The database group and the regular substitution panel are mutually exclusive, so exactly
        ''' one of them is visible after this call.
        ''' </summary>
        Private Sub ShowAppropriatePanel(ByVal isDBTableGrpVisible As Boolean)
            Me.pnlDatabaseTableFieldGrp.Visible = isDBTableGrpVisible
            Me.pnlRegularSubstitutions.Visible = Not isDBTableGrpVisible
        End Sub

        ''' <summary>
        ''' Dispatches on the selected variable's TypeParam, which decides which panel is shown and
        ''' what fills it. A type not named in the Select Case changes only the description. After
        ''' the panel is ready, an existing binding is restored into it.
        ''' </summary>
        Private Sub lstSubstitutions_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lstSubstitutions.SelectedIndexChanged
            Dim cs As CodeSubstitution = GetCurrentSubstitution()
            If cs IsNot Nothing Then
                lblDescription.Text = cs.DescriptionParam
                Select Case cs.TypeParam
                    Case "Button"
                        Me.ShowAvailableButtons()
                        ShowAppropriatePanel(False)
                    Case "ColumnType"
                        ShowAvailableColumnTypes()
                        ShowAppropriatePanel(False)
                    Case "Control", "TableControl", "RecordControl"
                        ' These types need the parsed markup, so it is re-read before listing; a
                        ' False result leaves the list empty.
                        Dim htmlExists As Boolean = InitializeHtmlRootNode()
                        ShowAvailableControls(htmlExists)
                        ShowAppropriatePanel(False)
                    Case "FieldLabel"
                        Me.ShowAvailableFieldLabels()
                        ShowAppropriatePanel(False)
                    Case "FieldName"
                        ShowAppropriatePanel(True)
                        FieldNameSelected(cs.DescriptionParam)
                        ' This flag is set only for the two database-backed types, and this method
                        ' never resets it.
                        CheckIfTableIsLinked = True
                    Case "FieldValue"
                        Me.ShowAvailableFieldValues()
                        ShowAppropriatePanel(False)
                    Case "Filter"
                        Dim htmlExists2 As Boolean = InitializeHtmlRootNode()
                        ShowAvailableFilters(htmlExists2)
                        ShowAppropriatePanel(False)
                    Case "DropDownList"
                        ShowAvailableDropDownListControls()
                        ShowAppropriatePanel(False)
                    Case "Table"
                        Me.ShowAvailableTableComponents()
                        ShowAppropriatePanel(False)
                    Case "TableName"
                        ShowAppropriatePanel(True)
                        TableNameSelected(cs.DescriptionParam)
                        CheckIfTableIsLinked = True
                    Case "ListItem"
                        ShowSpecifiedItems()
                        ShowAppropriatePanel(False)
                    Case "CrystalReportsClass"
                        ShowCrystalReportFilesInProject()
                        ShowAppropriatePanel(False)
                    Case "RecordControlClass"
                        Dim htmlExists3 As Boolean = InitializeHtmlRootNode()
                        ShowAvailableRecordTableControlClasses(True, htmlExists3)
                        ShowAppropriatePanel(False)
                    Case "TableControlClass"
                        Dim htmlExists4 As Boolean = InitializeHtmlRootNode()
                        ShowAvailableRecordTableControlClasses(False, htmlExists4)
                        ShowAppropriatePanel(False)
                    Case "File"
                        EnableFileBrowsePanel(cs.AdditionalDescription)
                        ShowAppropriatePanel(False)
                End Select

                ' Restores a prior choice. List-based bindings reselect their value, which raises
                ' the value list's change handler and stores the same value again. Database
                ' bindings reselect server, database and table, plus the field for FieldName, by
                ' exact text. Each assignment raises the handler wired in CustomizeDBTableGrp, and
                ' a text that is not found gives index -1.
                If SubstitutionBindings(CType(Me.lstSubstitutions.SelectedItem, ListItem).Value) IsNot Nothing Then
                    Dim svi As SubstitutionVariableInformation = _
                        CType(Me.SubstitutionBindings(CType(Me.lstSubstitutions.SelectedItem, ListItem).Value), SubstitutionVariableInformation)
                    If svi.SubstitutionType <> "TableName" AndAlso svi.SubstitutionType <> "FieldName" Then
                        Me.lbxSubstitutionValues.SelectedIndex = _
                            FindItemWithValue(Me.lbxSubstitutionValues, svi.SubstitutionValue)
                    ElseIf svi.SubstitutionType = "FieldName" Then
                        Me.DatabaseTableFieldGroup1.DatabaseGroupTableField.cmbServers.SelectedIndex = Me.DatabaseTableFieldGroup1.DatabaseGroupTableField.cmbServers.FindStringExact(svi.ServerName)
                        Me.DatabaseTableFieldGroup1.DatabaseGroupTableField.cmbDatabase.SelectedIndex = Me.DatabaseTableFieldGroup1.DatabaseGroupTableField.cmbDatabase.FindStringExact(svi.DatabaseName)
                        Me.DatabaseTableFieldGroup1.DatabaseGroupTableField.cmbTable.SelectedIndex = Me.DatabaseTableFieldGroup1.DatabaseGroupTableField.cmbTable.FindStringExact(svi.TableName)
                        Me.DatabaseTableFieldGroup1.FieldSelectorComboBoxField.SelectedIndex = Me.DatabaseTableFieldGroup1.FieldSelectorComboBoxField.FindStringExact(svi.SubstitutionValue)
                    Else
                        Me.DatabaseTableFieldGroup1.DatabaseGroupTableField.cmbServers.SelectedIndex = Me.DatabaseTableFieldGroup1.DatabaseGroupTableField.cmbServers.FindStringExact(svi.ServerName)
                        Me.DatabaseTableFieldGroup1.DatabaseGroupTableField.cmbDatabase.SelectedIndex = Me.DatabaseTableFieldGroup1.DatabaseGroupTableField.cmbDatabase.FindStringExact(svi.DatabaseName)
                        Me.DatabaseTableFieldGroup1.DatabaseGroupTableField.cmbTable.SelectedIndex = Me.DatabaseTableFieldGroup1.DatabaseGroupTableField.cmbTable.FindStringExact(svi.SubstitutionValue)
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Any pick in the value list, including one made in code, goes straight into the bindings.
        ''' </summary>
        Private Sub lbxSubstitutionValues_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lbxSubstitutionValues.SelectedIndexChanged
            UpdateSubsitutionBindings(lbxSubstitutionValues, GetCurrentSubstitution())
        End Sub

        ''' <summary>
        ''' Reads the picked value from whichever control supplied it, records it as the current
        ''' variable's binding and refreshes everything that depends on bindings. A Nothing value
        ''' with no error leaves any existing binding untouched, while an error removes it.
        ''' </summary>
        Private Sub UpdateSubsitutionBindings(ByRef controlContainingValues As Control, ByVal currentSubstitution As CodeSubstitution)
            Dim errorOccurred As Boolean = False

            Dim li As ListItem = CType(Me.lstSubstitutions.SelectedItem, ListItem)
            Dim selectedValue As String = Nothing

            ' For a ListBox, the value is the selected item's value, unless it is the
            ' INVALID_VALUE marker used by informational entries.
            If TypeOf controlContainingValues Is ListBox Then
                Dim selectedList As ListBox = CType(controlContainingValues, ListBox)
                If selectedList.SelectedItem IsNot Nothing Then
                    If Not (selectedList.SelectedItem.value = INVALID_VALUE) Then
                        selectedValue = selectedList.SelectedItem.value
                    End If
                End If
            ElseIf TypeOf controlContainingValues Is ComboBox Then
                Dim cb As ComboBox = CType(controlContainingValues, ComboBox)

                If cb.SelectedItem IsNot Nothing Then
                    ' A RichListItem comes from the database group. Its value is used, but a
                    ' placeholder server, database or table, or a placeholder field for a
                    ' FieldName variable, marks the pick as an error. Items of the standalone
                    ' combos pass their value unchecked.
                    If TypeOf cb.SelectedItem Is RichListItem Then
                        selectedValue = CType(cb.SelectedItem, RichListItem).Value

                        Dim selectedServer As RichListItem = CType(DatabaseTableFieldGroup1.DatabaseGroupTableField.cmbServers.SelectedItem, RichListItem)
                        Dim selectedDatabase As RichListItem = CType(DatabaseTableFieldGroup1.DatabaseGroupTableField.cmbDatabase.SelectedItem, RichListItem)
                        Dim selectedTable As RichListItem = CType(DatabaseTableFieldGroup1.DatabaseGroupTableField.cmbTable.SelectedItem, RichListItem)
                        If StringUtils.InvariantUCase(selectedServer.Value).Equals(StringUtils.InvariantUCase("<Please select a server>")) OrElse _
                            StringUtils.InvariantUCase(selectedDatabase.Value).Equals(StringUtils.InvariantUCase("<Please select a database>")) OrElse _
                            StringUtils.InvariantUCase(selectedTable.Value).Equals(StringUtils.InvariantUCase("<Please select a table>")) Then
                            errorOccurred = True
                        End If

                        If (currentSubstitution.TypeParam = "FieldName") AndAlso _
                            (StringUtils.InvariantUCase(selectedValue).Equals(StringUtils.InvariantUCase("<Please select a field>"))) Then
                            errorOccurred = True
                        End If
                    Else
                        selectedValue = cb.SelectedItem.value
                    End If
                End If
            ElseIf TypeOf controlContainingValues Is Button Then
                ' Only the Browse button counts, recognized by its text. The binding value is the
                ' whole label text, which for DLLs also includes the copy-target lines.
                Dim button As Button = CType(controlContainingValues, Button)
                If StringUtils.InvariantUCase(button.Text).Equals(StringUtils.InvariantUCase(Me.btnBrowse.Text)) Then
                    selectedValue = Me.lblBrowsedFileInfo.Text
                End If
            End If

            ' The information object is built before the checks so database details can be
            ' attached. It is stored only when a value exists and no error occurred.
            Dim svi As New SubstitutionVariableInformation(currentSubstitution.TypeParam, selectedValue)

            ' Database-backed types also record server, database, table, connection name and
            ' connection, read from the group's combos. lstSubstitutions_SelectedIndexChanged uses
            ' these names to restore the selection, and TableNameSelected checks the connection.
            If currentSubstitution.TypeParam = "TableName" OrElse currentSubstitution.TypeParam = "FieldName" Then
                Dim selectedServer As RichListItem = CType(DatabaseTableFieldGroup1.DatabaseGroupTableField.cmbServers.SelectedItem, RichListItem)
                Dim selectedDatabase As RichListItem = CType(DatabaseTableFieldGroup1.DatabaseGroupTableField.cmbDatabase.SelectedItem, RichListItem)
                Dim selectedTable As RichListItem = CType(DatabaseTableFieldGroup1.DatabaseGroupTableField.cmbTable.SelectedItem, RichListItem)

                svi.DatabaseConnectionName = CType(selectedDatabase.Info, DatabaseConnection).ConnectionName
                svi.TableName = selectedTable.Value
                svi.ServerName = selectedServer.Value
                svi.DatabaseName = selectedDatabase.Value
                svi.Connection = CType(selectedDatabase.Info, DatabaseConnection)
            End If

            ' On success the binding is stored, and the list entry's text becomes, for example,
            ' "TableVar = Orders" while its value stays "TableVar". All bindings are applied
            ' through PerformVariableSubstitutions first, and then the code is collected again for
            ' the preview.
            If Not IsNothing(svi.SubstitutionValue) AndAlso errorOccurred = False Then
                SubstitutionBindings(li.Value) = svi
                Dim newSvi As SubstitutionVariableInformation = _
                    CType(SubstitutionBindings(li.Value), SubstitutionVariableInformation)
                CType(lstSubstitutions.SelectedItem, ListItem).Text = li.Value & " = " & newSvi.SubstitutionValue
                CustomizationWizard.PerformVariableSubstitutions(SubstitutionBindings, Nothing)
                Me.SyntaxDocument1.Text = CustomizationWizardDialog.CollectCodeFragments(CustomizationWizardDialog.Instance.Customization, True)
            ElseIf errorOccurred Then
                ' An error clears any earlier binding of this variable, so the Finish check that
                ' follows can turn false again. For example, three listed variables with two
                ' bindings give 2 >= 3, which is False, so Finish is disabled.
                RemoveFromSubstitution(li.Value)
            End If

            ' Finish stays disabled until there are at least as many bindings as listed
            ' variables.
            EnableFinishStep(Me.SubstitutionBindings.Count >= Me.lstSubstitutions.Items.Count)
        End Sub

        ''' <summary>
        ''' returns the index of the item in the listbox whose value = string value passed
        ''' returns -1 if no such item is found
        ''' the string values are compared in a caseinsensitive manner
        ''' </summary>
        Private Function FindItemWithValue(ByVal lBox As ListBox, ByVal val As String) As Integer
            ' Walks the items in order with a manual index, so the first match wins; "orders"
            ' finds an entry whose value is "Orders". Callers assign the result straight to
            ' SelectedIndex, where -1 clears the selection.
            Dim count As Integer = 0
            For Each li As ListItem In lBox.Items
                If StringUtils.InvariantLCase(li.Value) = StringUtils.InvariantLCase(val) Then
                    Return count
                End If
                count += 1
            Next
            Return -1
        End Function

        Private Sub splitVertical_Move(ByVal sender As Object, ByVal e As System.EventArgs)
        End Sub

#Region "Table Field selection"
        ''' <summary>
        ''' Holds the connection list loaded by ShowAvailableTables and searched by
        ''' GetDatabaseConnectionObject. It is Nothing until ShowAvailableTables has filled the
        ''' database combo.
        ''' </summary>
        Private _connectionsList As ArrayList

        ''' <summary>
        ''' Searches linearly by ConnectionName with an exact, case-sensitive comparison and returns
        ''' Nothing when there is no match.
        ''' </summary>
        Private Function GetDatabaseConnectionObject(ByVal connectionName As String) As DatabaseConnection
            For Each connection As DatabaseConnection In _connectionsList
                If connection.ConnectionName = connectionName Then
                    Return connection
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Populates databases combo-box
        ''' </summary>
        Private Sub ShowAvailableTables()
            ' The database combo and the connection list are built only once, while the table and
            ' field panel is hidden and the combo is empty; later calls only reset the field
            ' controls and restore the binding. Database entries show DatabaseName and carry
            ' ConnectionName as their value, which PopulateTableList and the bindings use.
            If Not pnlTableFieldSelector.Visible Then
                If cmbDatabase.Items.Count < 1 Then
                    Dim currentSchemaManager As SchemaManager = GalvaVik.Designer.SchemaManagement.Common.SchemaMgr
                    Dim connL As New DatabaseConnectionManager( _
                        ApplicationFunctions.GetApplicationDirectory(), DatabaseConnectionManager.RetrievalType.ByDirectory)
                    Dim connList As ArrayList = connL.GetArrayList()
                    _connectionsList = connList

                    Dim connEnum As IEnumerator = connList.GetEnumerator()

                    ' step 1:  reinitialize the database combobox
                    Me.cmbDatabase.Items.Clear()
                    Me.cmbDatabase.Items.Add(New ListItem(PLEASE_SELECT_STRING))
                    While connEnum.MoveNext()
                        Dim conn As DatabaseConnection = CType(connEnum.Current, DatabaseConnection)

                        Dim databaseListItem As New ListItem(conn.DatabaseName, conn.ConnectionName)
                        Me.cmbDatabase.Items.Add(databaseListItem)
                    End While

                    'Select the first item as selected by default and populate 
                    'the table list according to the first item of databases
                    Me.cmbDatabase.SelectedIndex = 0
                    PopulateTableList(CStr(Me.cmbDatabase.SelectedValue))

                    ' The table combo starts disabled; cmbDatabase_SelectedValueChanged enables it
                    ' once a real database is chosen.
                    Me.cmbTable.Enabled = False
                    Me.lblTableLabel.Enabled = False
                    Me._supressFieldListRefresh = False
                End If
                SetVisibilityForSubstitutionValues(SubstitutionValuePanelTypes.TableFieldPanel)
            End If

            ' The field combo is hidden and disabled on every call, and ShowTableFieldSelector
            ' makes it visible again afterwards.
            Me.cmbField.Enabled = False
            Me.lblFieldLabel.Enabled = False
            Me.cmbField.Visible = False
            Me.lblFieldLabel.Visible = False

            ' A bound variable gets its database reselected by connection name and its table by
            ' the bound value; an unbound one gets the table placeholder.
            Dim svi As SubstitutionVariableInformation = _
                CType(Me.SubstitutionBindings(Me.lstSubstitutions.SelectedItem.value), SubstitutionVariableInformation)

            If svi Is Nothing Then
                BinderUtils.SetSelectedItemValue(cmbTable, PLEASE_SELECT_STRING, False)
            Else
                ' Setting selected database, table and field
                Dim tableInfo As String = svi.SubstitutionValue
                BinderUtils.SetSelectedItemValue(cmbDatabase, svi.DatabaseConnectionName, False)
                BinderUtils.SetSelectedItemValue(cmbTable, tableInfo, False)
            End If
        End Sub

        ''' <summary>
        ''' These two variables are used to prevent continuous recursion
        ''' One every change of cmbDatabase.cmbTable kicks of the onValueChanged for cmbField controls,
        ''' Populates list of databases, and fields (depends on which control is requesting them)(and subsequently sets the
        ''' current selected item(s) if the control has previously been populated with this information)
        ''' </summary>
        Private _supressFieldListRefresh As Boolean = False

        ''' <summary>
        ''' Builds on ShowAvailableTables and then reveals the field combo. Because
        ''' ShowAvailableTables has just hidden that combo, the block below runs on every call: the
        ''' database is reset to index 0, and the fields are cleared and disabled. The bound
        ''' database, table and field are then reselected by value.
        ''' </summary>
        Private Sub ShowTableFieldSelector()
            'The intended behavior here is to set selected table and field name if this customization has been done
            'So we always need to show the database and table
            ShowAvailableTables()

            If Not Me.cmbField.Visible Then
                ' The flag keeps cmbTable_SelectedValueChanged from loading fields while the
                ' database index is reset.
                _supressFieldListRefresh = True
                Me.cmbField.Visible = True
                Me.lblFieldLabel.Visible = True

                If Me.cmbDatabase.Items.Count > 0 Then
                    Me.cmbDatabase.SelectedIndex = 0
                End If
                Me.cmbField.Items.Clear()
                Me.cmbField.Enabled = False
                Me.lblFieldLabel.Enabled = False
                _supressFieldListRefresh = False
            End If

            Dim svi As SubstitutionVariableInformation = _
                CType(Me.SubstitutionBindings(Me.lstSubstitutions.SelectedItem.value), SubstitutionVariableInformation)

            If svi Is Nothing Then
                BinderUtils.SetSelectedItemValue(cmbField, PLEASE_SELECT_STRING, False)
            Else
                Dim fieldName As String = svi.SubstitutionValue
                BinderUtils.SetSelectedItemValue(cmbDatabase, svi.DatabaseConnectionName, False)
                BinderUtils.SetSelectedItemValue(cmbTable, svi.TableName, False)
                BinderUtils.SetSelectedItemValue(cmbField, fieldName, False)
            End If
        End Sub

        ''' <summary>
        ''' Populates the table combo-box once the database is selected
        ''' make sure the entire data is populated in the database combobox otherwise db = nothing
        ''' </summary>
        Private Sub PopulateTableList(ByVal selectedDatabase As String)
            ' An empty database name leaves the table combo untouched. Otherwise the combo is
            ' rebuilt sorted, with the placeholder and each TABLE_NAME that SchemaLookup returns
            ' for that connection name. Because Sorted is on, the index 0 selected afterwards is
            ' whichever entry sorts first.
            If selectedDatabase <> "" Then
                ' Sets sorting to true
                Me.cmbTable.Items.Clear()
                Me.cmbTable.Sorted = True
                Me.cmbTable.Items.Add(New ListItem(PLEASE_SELECT_STRING))

                Dim tables As System.Data.DataTable = Nothing
                tables = SchemaLookup.GetSchemaTableByName(selectedDatabase)

                ' Populate the appropriate rows
                For Each row As System.Data.DataRow In tables.Rows
                    ' Reading a field of a deleted DataRow throws, so deleted rows are skipped.
                    If row.RowState <> System.Data.DataRowState.Deleted Then
                        Dim tableName As String = CStr(row("TABLE_NAME"))
                        Me.cmbTable.Items.Add(New ListItem(tableName))
                    End If
                Next

                If Me.cmbTable.Items.Count > 0 Then
                    Me.cmbTable.SelectedIndex = 0
                End If
            End If
        End Sub

        ''' <summary>
        '''  Populates the field combo-box once the table has been selected 
        ''' </summary>
        Private Sub PopulateFieldList(ByVal selectedTable As String)
            ' Rebuilds the field combo for a table of the selected database. The schema is read
            ' for the table first. If the table is also linked, fields come from the wizard's
            ' table definition, each showing the column name with NamingPolicy's column identifier
            ' as its value, and that identifier is what a FieldName binding stores. Unlinked
            ' tables list their display names as both text and value.
            If selectedTable <> "" Then
                Me.cmbField.Items.Clear()
                ' Sets sorting to true
                Me.cmbField.Sorted = True
                Me.cmbField.Items.Add(New ListItem(PLEASE_SELECT_STRING))
                Dim toBeTable As Object = Me.cmbDatabase.SelectedItem
                ' if the table is not there yet, that gives problem
                ' because we need to check if the table is linked or not, for that we need the dbname
                Dim dbname As String = CStr(Me.cmbDatabase.SelectedItem.Value)
                ' dbname is the database entry's value, that is, the connection name. It serves
                ' both as the database argument and as the key for finding the DatabaseConnection.
                Dim unlinkedTableSchema As Designer.SchemaManagement.XmlTableDefinition = SchemaManager.GetTableSchema(selectedTable, dbname, GetDatabaseConnectionObject(dbname))
                Dim linkedTableSchema As Designer.SchemaManagement.XmlTableDefinition = GalvaVik.Designer.SchemaManagement.Common.SchemaMgr.GetCurrentlyLinkedTableDefinition(unlinkedTableSchema.TableName)
                Dim bColumn As BaseColumn
                Dim tableDef As TableDefinition
                If linkedTableSchema IsNot Nothing Then
                    If unlinkedTableSchema IsNot Nothing Then
                        tableDef = CustomizationWizard.GetTableDefinition(unlinkedTableSchema.TableName)
                        For Each bColumn In tableDef.Columns
                            Dim columnId As String = NamingPolicy.GetColumnIdentifier(bColumn)
                            Dim newItem As New ListItem(bColumn.Name, columnId)
                            Me.cmbField.Items.Add(newItem)
                        Next
                    End If
                Else
                    For Each dc As ColumnDefinition In unlinkedTableSchema.GetColumns()
                        Dim newItem As New ListItem(dc.DisplayName, dc.DisplayName)
                        Me.cmbField.Items.Add(newItem)
                    Next
                End If
                If Me.cmbField.Items.Count > 0 Then
                    Me.cmbField.SelectedIndex = 0
                End If
            End If
        End Sub

#End Region

#Region "Control substitution variables HTML/TABLE/RECORD"
        ''' <summary>
        ''' These two variables are used to prevent continuous recursion
        ''' One every change of cmbParentControl.cmbChildControl controls,
        ''' Populates list of conrols, and subsequently sets the
        ''' current selected item(s) if the control has previously been populated with this information)
        ''' </summary>
        Private _supressChildControlListRefresh As Boolean = False

        ''' <summary>
        ''' This is the placeholder text of the standalone selectors. These ListItems are created
        ''' without a value, so their Value also reads "&lt;Please Select&gt;", which is why
        ''' handlers compare either Text or Value against it.
        ''' </summary>
        Private Const PLEASE_SELECT_STRING As String = "<Please Select>"

        ''' <summary>
        ''' Populates the child control combo-box once the parent control has been selected 
        ''' </summary>
        ''' <param name="selectedParentControl">Name of the selected parent control</param>
        ''' <param name="contType">Type of child control to show</param>
        Private Sub PopulateChildControlList(ByVal selectedParentControl As String, ByVal contType As ControlType)
            ' Rebuilds the child combo under the parent whose NAME is selectedParentControl, found
            ' anywhere in the markup whatever its element type. For TableControl variables, each
            ' named descendant with a compositor is offered, except Template and Group elements.
            ' Otherwise a Table parent is narrowed to its first ItemTemplate, and its descendants
            ' are filtered by contType: All adds each one, and Buttons adds only those whose
            ' compositor Type is "Button".
            If selectedParentControl <> "" Then
                Me.cmbChildControl.Items.Clear()
                ' Sets sorting to true
                Me.cmbChildControl.Sorted = True
                Me.cmbChildControl.Items.Add(New ListItem(PLEASE_SELECT_STRING))
                Dim parentNode As XmlNode = FindNode(finalRootElement, "", selectedParentControl, ImlNamespaceManager)
                If parentNode IsNot Nothing Then
                    Dim cs As CodeSubstitution = GetCurrentSubstitution()
                    If cs.TypeParam = "TableControl" Then
                        Dim buttons As XmlNodeList = FindAllElements(parentNode, "", ImlNamespaceManager)
                        For index As Integer = 0 To buttons.Count - 1
                            Dim currentButtonNode As XmlNode = buttons.Item(index)
                            If IsValidRecordControlElement(currentButtonNode.LocalName) Then
                                Dim currentName As String = currentButtonNode.Attributes(ImlNameSpace & ":NAME").Value
                                Dim compositorExists As Boolean = _
                                    CustomizationWizardDialog.Instance.ComponentDefinition.IsCompositorExisting(currentName)
                                If compositorExists Then
                                    Dim li As New ListItem(currentName, currentName)
                                    Me.cmbChildControl.Items.Add(li)
                                End If
                            End If
                        Next
                    Else
                        Dim localName As String = parentNode.LocalName
                        If localName.ToUpper().Equals("Table".ToUpper()) Then
                            parentNode = FindNode(parentNode, "ItemTemplate", "", ImlNamespaceManager)
                        End If

                        Dim children As XmlNodeList = FindAllElements(parentNode, "", ImlNamespaceManager)
                        For index As Integer = 0 To children.Count - 1
                            Dim currentChildNode As XmlNode = children.Item(index)
                            If IsValidRecordControlElement(currentChildNode.LocalName) Then
                                Dim currentName As String = currentChildNode.Attributes(ImlNameSpace & ":NAME").Value
                                Dim compositorExists As Boolean = CustomizationWizardDialog.Instance.ComponentDefinition.IsCompositorExisting(currentName)
                                If compositorExists Then
                                    Select Case contType
                                        Case ControlType.DropdownLists
                                        Case ControlType.All
                                            Dim li As New ListItem(currentName, currentName)
                                            Me.cmbChildControl.Items.Add(li)
                                        Case ControlType.Buttons
                                            ' gets the type through the CDF to make sure this = "button"
                                            Dim attrGroupForChild As ComponentAttributeGroup = CustomizationWizardDialog.Instance.ComponentDefinition.GetCompositor(currentName)
                                            If attrGroupForChild.GetAttribute("Type") = "Button" Then
                                                Dim li2 As New ListItem(currentName, currentName)
                                                Me.cmbChildControl.Items.Add(li2)
                                            End If
                                    End Select
                                End If
                            End If
                        Next
                    End If
                    ' The placeholder was added first, so the count is at least one whenever the
                    ' parent node was found.
                    If Me.cmbChildControl.Items.Count > 0 Then
                        ' if controlname exists, otherwise BinderUtils.SetSelectedItemValue throws exception
                        If CustomizationWizardDialog.Instance.ControlName <> "" Then
                            BinderUtils.SetSelectedItemValue(cmbChildControl, CustomizationWizardDialog.Instance.ControlName, False)
                        Else
                            BinderUtils.SetSelectedItemValue(cmbChildControl, PLEASE_SELECT_STRING, False)
                        End If
                    End If
                End If
            End If
        End Sub

#End Region

        ''' <summary>
        ''' Makes one of the four value areas visible and frontmost and hides the other three.
        ''' Nothing happens when the requested area is already visible, so the others are hidden
        ''' only on an actual switch.
        ''' </summary>
        Private Sub SetVisibilityForSubstitutionValues(ByVal visibilityType As SubstitutionValuePanelTypes)
            Select Case visibilityType
                Case SubstitutionValuePanelTypes.ControlsPanel
                    If Not pnlControlsSelector.Visible Then
                        pnlControlsSelector.Visible = True
                        pnlControlsSelector.BringToFront()
                        Me.pnlTableFieldSelector.Visible = False
                        Me.lbxSubstitutionValues.Visible = False
                        Me.pnlOpenFileDialog.Visible = False
                    End If
                Case SubstitutionValuePanelTypes.TableFieldPanel
                    If Not pnlTableFieldSelector.Visible Then
                        pnlTableFieldSelector.Visible = True
                        pnlTableFieldSelector.BringToFront()
                        Me.lbxSubstitutionValues.Visible = False
                        Me.pnlControlsSelector.Visible = False
                        Me.pnlOpenFileDialog.Visible = False
                    End If
                Case SubstitutionValuePanelTypes.SubstitutionValuesListBox
                    If Not lbxSubstitutionValues.Visible Then
                        lbxSubstitutionValues.Visible = True
                        lbxSubstitutionValues.BringToFront()
                        Me.pnlTableFieldSelector.Visible = False
                        Me.pnlControlsSelector.Visible = False
                        Me.pnlOpenFileDialog.Visible = False
                    End If
                Case SubstitutionValuePanelTypes.OpenFileDialog
                    If Not Me.pnlOpenFileDialog.Visible Then
                        pnlOpenFileDialog.Visible = True
                        pnlOpenFileDialog.BringToFront()
                        Me.lbxSubstitutionValues.Visible = False
                        Me.pnlTableFieldSelector.Visible = False
                        Me.pnlControlsSelector.Visible = False
                    End If
            End Select
        End Sub

#Region "Event handlers (methods) for the table field selector and controls selector panels"
        ''' <summary>
        ''' For TableName variables, a table other than the placeholder is bound at once. For other
        ''' types, unless suppressed during resets made in code, the placeholder clears and disables
        ''' the field combo. A real table enables the field combo and loads its fields by the
        ''' table's value.
        ''' </summary>
        Private Sub cmbTable_SelectedValueChanged(ByVal sender As Object, ByVal e As EventArgs)
            Dim cs As CodeSubstitution = GetCurrentSubstitution()
            If cs.TypeParam = "TableName" Then
                'Update the subsitution bindings
                If Me.cmbTable.SelectedItem.text <> PLEASE_SELECT_STRING Then
                    UpdateSubsitutionBindings(cmbTable, GetCurrentSubstitution())
                End If
            Else
                If Not _supressFieldListRefresh Then
                    If Me.cmbTable.SelectedItem.value = PLEASE_SELECT_STRING Then
                        Me.cmbField.Items.Clear()
                        Me.cmbField.Enabled = False
                        Me.lblFieldLabel.Enabled = False
                    Else
                        Me.lblFieldLabel.Enabled = True
                        Me.cmbField.Enabled = True

                        ' populate field list using the selected table
                        PopulateFieldList(Me.cmbTable.SelectedItem.value)
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Follows the same pattern for the control selector. Nothing happens while the parent
        ''' combo is being filled; the placeholder empties and disables the child combo, and a real
        ''' parent reloads its children with ControlType.All.
        ''' </summary>
        Private Sub cmbParentControl_SelectedValueChanged(ByVal sender As Object, ByVal e As EventArgs)
            If Not _supressChildControlListRefresh Then
                If Me.cmbParentControl.SelectedItem.value = PLEASE_SELECT_STRING Then
                    Me.cmbChildControl.Items.Clear()
                    Me.cmbChildControl.Enabled = False
                    Me.lblChildControlLabel.Enabled = False
                Else
                    Me.lblChildControlLabel.Enabled = True
                    Me.cmbChildControl.Enabled = True

                    PopulateChildControlList(Me.cmbParentControl.SelectedItem.value, ControlType.All)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Sets the dialog's SafeClassPath, chosen by CustomizationType, to the generated source
        ''' file the customization goes into. Page, the CSharp constructor types and RecordControl
        ''' leave it unchanged. The extension follows the project's code language: .cs for C#, .vb
        ''' otherwise.
        ''' </summary>
        Private Sub SetSourceFilePathInDialog(ByVal cc As CodeCustomization)
            Dim extension As String = ".vb"
            If DesignerSettings.Current.CodeLanguage = System.Management.CodeLanguage.CSharp Then
                extension = ".cs"
            End If

            Dim fileName As String
            Dim tableName As String

            Select Case cc.CustomizationType
                Case "Page"
                Case "DataAccessClass"
                    Dim currentWizard As CustomizationWizard = CType(Me.Wizard, CustomizationWizard)
                    ' The wizard infers the table name here. When no linked table definition
                    ' exists, SafeClassPath becomes a marker and the table name is stored on the
                    ' dialog. Otherwise the file is looked up under Business Layer for framework
                    ' 2.0 and under Data Access Layer for other frameworks.
                    tableName = currentWizard.InferTableNameFromVariables(Nothing)
                    Dim linkedTableDefinition As Designer.SchemaManagement.XmlTableDefinition = GalvaVik.Designer.SchemaManagement.Common.SchemaMgr.GetCurrentlyLinkedTableDefinition(tableName)

                    If linkedTableDefinition IsNot Nothing Then
                        fileName = NamingPolicy.GetTableAccessClassFileName(tableName, DesignerSettings.Current.CodeLanguage)
                        ' Need to use the PagePropertiesSourcePageText for products with framework 1.x (BL class name is MyTable.aspx.vb for 1.x
                        ' while for 2.0 it changes to MyTableAccess.vb - in App_Code folder.
                        If ApplicationFunctions.IsFrameWork20() Then
                            CustomizationWizardDialog.Instance.SafeClassPath = CustomizationWizard.FindPagePropertiesSourcePageText("Business Layer", fileName)
                        Else
                            CustomizationWizardDialog.Instance.SafeClassPath = CustomizationWizard.FindPagePropertiesSourcePageText("Data Access Layer", fileName)
                        End If
                    Else
                        fileName = tableName & " will be linked and code will be insterted in it."
                        CustomizationWizardDialog.Instance.SafeClassPath = "_Not_Yet_Linked_Table"
                        CustomizationWizardDialog.Instance.TableName = tableName
                    End If
                ' SQL access classes are looked up under Data Access Layer whatever the framework;
                ' an unlinked table gets the same marker treatment as DataAccessClass.
                Case "SQLAccessClass"
                    Dim currentWizard As CustomizationWizard = CType(Me.Wizard, CustomizationWizard)
                    tableName = currentWizard.InferTableNameFromVariables(Nothing)
                    Dim sqlTableDefinition As Designer.SchemaManagement.XmlTableDefinition = GalvaVik.Designer.SchemaManagement.Common.SchemaMgr.GetCurrentlyLinkedTableDefinition(tableName)
                    If sqlTableDefinition IsNot Nothing Then
                        fileName = NamingPolicy.GetTableSqlAccessClassFileName(tableName, DesignerSettings.Current.CodeLanguage)
                        CustomizationWizardDialog.Instance.SafeClassPath = CustomizationWizard.FindPagePropertiesSourcePageText("Data Access Layer", fileName)
                    Else
                        fileName = tableName & " will be linked and code will be insterted in it."
                        CustomizationWizardDialog.Instance.SafeClassPath = "_Not_Yet_Linked_Table"
                        CustomizationWizardDialog.Instance.TableName = tableName
                    End If
                Case "InstructionsOnly"
                    CustomizationWizardDialog.Instance.SafeClassPath = ""
                Case "SignInControl"
                    CustomizationWizardDialog.Instance.SafeClassPath = CustomizationWizard.FindPagePropertiesSourcePageText("Pages", "SignIn_Control.ascx" & extension)
                Case "BasePage"
                    CustomizationWizardDialog.Instance.SafeClassPath = CustomizationWizard.FindPagePropertiesSourcePageText("Pages", "BaseApplicationPage" & extension)
                Case "CSharpPageConstructor", "CSharpTableControlConstructor", "CSharpRecordControlConstructor"
                ' Runs only when a table name could be inferred; otherwise SafeClassPath keeps its
                ' old value.
                Case "RecordClass"
                    Dim currentWizard As CustomizationWizard = CType(Me.Wizard, CustomizationWizard)
                    tableName = currentWizard.InferTableNameFromVariables(Nothing)

                    If tableName IsNot Nothing Then
                        fileName = NamingPolicy.GetRecordClassFileName(tableName, DesignerSettings.Current.CodeLanguage)
                        If ApplicationFunctions.IsFrameWork20() Then
                            CustomizationWizardDialog.Instance.SafeClassPath = CustomizationWizard.FindPagePropertiesSourcePageText("Business Layer", fileName)
                        Else
                            CustomizationWizardDialog.Instance.SafeClassPath = CustomizationWizard.FindPagePropertiesSourcePageText("Data Access Layer", fileName)
                        End If
                    End If
                ' Uses the same framework-based layer choice as RecordClass for the record class
                ' file.
                Case "CSharpRecordClassConstructor"
                    Dim currentWizard As CustomizationWizard = CType(Me.Wizard, CustomizationWizard)
                    tableName = currentWizard.InferTableNameFromVariables(Nothing)
                    fileName = NamingPolicy.GetRecordClassFileName(tableName, DesignerSettings.Current.CodeLanguage)
                    If ApplicationFunctions.IsFrameWork20() Then
                        CustomizationWizardDialog.Instance.SafeClassPath = CustomizationWizard.FindPagePropertiesSourcePageText("Business Layer", fileName)
                    Else
                        CustomizationWizardDialog.Instance.SafeClassPath = CustomizationWizard.FindPagePropertiesSourcePageText("Data Access Layer", fileName)
                    End If
                Case "RecordControl"
            End Select
        End Sub

        ''' <summary>
        ''' A real field pick in the standalone selector is bound. The placeholder, compared by
        ''' text, is ignored without unbinding.
        ''' </summary>
        Private Sub cmbField_SelectedValueChanged(ByVal sender As Object, ByVal e As EventArgs)
            If Me.cmbField.SelectedItem.text <> PLEASE_SELECT_STRING Then
                'Update the subsitution bindings
                UpdateSubsitutionBindings(cmbField, GetCurrentSubstitution())
            End If
        End Sub

        ''' <summary>
        ''' Child control picks follow the same rule: the placeholder is ignored and any other pick
        ''' is bound.
        ''' </summary>
        Private Sub cmbChildControl_SelectedValueChanged(ByVal sender As Object, ByVal e As EventArgs)
            If Me.cmbChildControl.SelectedItem.text <> PLEASE_SELECT_STRING Then
                'Update the subsitution bindings
                UpdateSubsitutionBindings(cmbChildControl, GetCurrentSubstitution())
            End If
        End Sub

#Region "Validation Code"
        ''' <summary>
        ''' Joins the names of listed variables that have no binding, separated by commas. For
        ''' example, entries A, B and C with only B bound give "A, C".
        ''' </summary>
        Private Function GetMissingSubstitutions() As String
            Dim missingSubs As String = ""
            For Each li As ListItem In lstSubstitutions.Items
                If SubstitutionBindings(li.Value) Is Nothing Then
                    missingSubs = missingSubs & IIf(missingSubs = "", li.Value, ", " & li.Value)
                End If
            Next
            Return missingSubs
        End Function

        ''' <summary>
        ''' Blocks leaving the step while fewer bindings exist than listed variables, naming the
        ''' missing ones; otherwise it picks the source file path for the customization. For
        ''' example, three listed variables with two bound show the message and set e.Cancel.
        ''' </summary>
        Public Overrides Sub OnValidateStep(ByVal e As System.ComponentModel.CancelEventArgs)
            If Not IsNothing(Me) AndAlso _
                Not IsNothing(lstSubstitutions) AndAlso _
                Not IsNothing(lstSubstitutions.Items) AndAlso _
                Not IsNothing(lstSubstitutions.Items.Count) AndAlso _
                Not IsNothing(SubstitutionBindings) AndAlso _
                Not IsNothing(SubstitutionBindings.Count) AndAlso _
                lstSubstitutions.Items.Count > SubstitutionBindings.Count Then
                MessageBox.Show("Please select substitutions for " & GetMissingSubstitutions(), "Missing Substitution Values", MessageBoxButtons.OK)
                e.Cancel = True
            Else
                SetSourceFilePathInDialog(CustomizationWizardDialog.Instance.Customization)
            End If
        End Sub
#End Region

        ''' <summary>
        ''' Holds the customization whose bindings are kept. OnShowStep compares its FilePath with
        ''' the dialog's, and btnBrowse_Click records chosen files on it.
        ''' </summary>
        Private _currentCustomization As CodeCustomization
        ''' <summary>
        ''' Maps a variable name, taken from the list item value, to its
        ''' SubstitutionVariableInformation. Its count is compared against the number of
        ''' listed variables to enable Finish.
        ''' </summary>
        Private _substitutionBindings As Hashtable
        ''' <summary>
        ''' Backs the RecordTableControl property.
        ''' </summary>
        Private _recordTableControlClassName As ComponentAttributeGroup
        Private _XmlSerializer As IsdXmlSerializer
        Private _NameSpaceMgr As XmlNamespaceManager

        ''' <summary>
        ''' Opens a file dialog filtered by the variable's FileExtension, so "dll" gives the filter
        ''' "dll|*.dll", or by all files when no extension is set. The chosen path is added to the
        ''' customization's SelectedFiles once, and to SelectedFileTypes with the extension,
        ''' replacing any earlier entry. It is then written to the label and bound.
        ''' </summary>
        Private Sub btnBrowse_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnBrowse.Click
            Dim cs As CodeSubstitution = GetCurrentSubstitution()
            Me.OpenFileDialog.InitialDirectory = "c:\"

            Dim extension As String = ""
            If (Not IsNothing(cs)) AndAlso (Not IsNothing(cs.FileExtension)) AndAlso (cs.FileExtension <> "") Then
                extension = cs.FileExtension
                Me.OpenFileDialog.Filter = extension & "|*." & extension
            Else
                Me.OpenFileDialog.Filter = "All Files|*.*"
            End If
            Me.OpenFileDialog.FilterIndex = 0

            If OpenFileDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then ' Show the open file dialog
                Dim selectedFileName As String = OpenFileDialog.FileName
                Dim selectedFileType As String = extension

                ' customFile joins the bin directory directly with the bare file name, and it
                ' appears only in the DLL form of the label.
                Dim binFolder As String = _currentCustomization.GetBinDirectory()
                Dim justFileName As String = _currentCustomization.GetFileName(selectedFileName)
                Dim customFile As String = binFolder & justFileName

                If Not (_currentCustomization.SelectedFiles.Contains(selectedFileName)) Then
                    _currentCustomization.SelectedFiles.Add(selectedFileName)
                End If

                If Not (_currentCustomization.SelectedFileTypes.Contains(selectedFileName)) Then
                    _currentCustomization.SelectedFileTypes.Add(selectedFileName, selectedFileType)
                Else
                    _currentCustomization.SelectedFileTypes.Remove(selectedFileName)
                    _currentCustomization.SelectedFileTypes.Add(selectedFileName, selectedFileType)
                End If

                ' DLLs rewrite the label to "path", a blank line, "will be copied to", a blank
                ' line, then the bin path. Other files set it to the path. The binding below reads
                ' this label text as its value.
                If StringUtils.InvariantUCase(extension).Equals(StringUtils.InvariantUCase("DLL")) Then
                    Dim newLine As String = vbCrLf & vbCrLf
                    Me.lblBrowsedFileInfo.Text = selectedFileName & newLine & lblBrowseFileText & newLine & customFile
                Else
                    Me.lblBrowsedFileInfo.Text = selectedFileName
                End If
                UpdateSubsitutionBindings(btnBrowse, GetCurrentSubstitution())
            End If
        End Sub

        ''' <summary>
        ''' The placeholder empties and disables the table combo. A real database enables the table
        ''' combo and reloads its tables by connection name; no suppression flag is checked here.
        ''' </summary>
        Private Sub cmbDatabase_SelectedValueChanged(ByVal sender As Object, ByVal e As EventArgs)
            If Me.cmbDatabase.SelectedItem.value = PLEASE_SELECT_STRING Then
                Me.cmbTable.Items.Clear()
                Me.cmbTable.Enabled = False
                Me.lblTableLabel.Enabled = False
            Else
                Me.lblTableLabel.Enabled = True
                Me.cmbTable.Enabled = True

                ' populate table list using the selected database
                PopulateTableList(Me.cmbDatabase.SelectedItem.value)
            End If
        End Sub
#End Region

        ''' <summary>
        ''' Splits the substitution area 60/40 between the selection panel and the code preview. For
        ''' example, a height of 500 gives 300 and 200, each rounded by CInt.
        ''' </summary>
        Private Sub CustomizationParameterSubstitutionStep_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Resize
            pnlMain.Size = New System.Drawing.Size(pnlMain.Size.Width, CInt(pnlSubstitution.Size.Height * 0.6))
            Me.pnlCode.Size = New System.Drawing.Size(Me.pnlCode.Size.Width, CInt(pnlSubstitution.Size.Height * 0.4))
        End Sub

        ''' <summary>
        ''' Set to True when a TableName or FieldName variable is selected, and exposed through
        ''' CheckIfTableIsLinked.
        ''' </summary>
        Private _checkIfTableIsLinked As Boolean = False
        Public Property CheckIfTableIsLinked() As Boolean
            Get
                Return _checkIfTableIsLinked
            End Get
            Set(ByVal value As Boolean)
                _checkIfTableIsLinked = value
            End Set
        End Property

#Region "Constants"
        ''' <summary>
        ''' This is the middle line of the DLL label text built in btnBrowse_Click.
        ''' </summary>
        Private Const lblBrowseFileText As String = "will be copied to"

#Region "Data Types"
        ''' <summary>
        ''' This is the value of informational list entries, which UpdateSubsitutionBindings never
        ''' binds.
        ''' </summary>
        Private Const INVALID_VALUE As String = "Invalid"
#End Region
        ''' <summary>
        ''' Set when a default button or class is preselected. While it is True and the same file is
        ''' shown again, OnShowStep keeps the substituted preview instead of reloading the raw code.
        ''' </summary>
        Private _codeUpdated As Boolean = False
        Private _customizationName As String = "" ' This string used to check whether we already created the code for the page.
#End Region
    End Class
End Namespace
