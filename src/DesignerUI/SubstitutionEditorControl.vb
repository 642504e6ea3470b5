Option Explicit On 

Imports BaseClasses.Utils
Imports BaseClasses.Utils.StringUtils

Namespace DesignerUI
    Partial Class SubstitutionEditorControl
        Inherits CodeEditorStep

        ''' <summary>
        ''' Created by InitializeComponent and released in Dispose only when disposing is True;
        ''' InitializeComponent adds each control to Me.Controls, not to this container.
        ''' </summary>
        Private components As System.ComponentModel.IContainer

        'UserControl overrides dispose to clean up the component list.
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            ' Owned components are released only on an explicit Dispose. The finalizer path leaves
            ' managed objects alone.
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            ' The base Dispose is called whatever the value of disposing, and only after this
            ' class has released its own components, so the cleanup in CodeEditorStep always runs.
            MyBase.Dispose(disposing)
        End Sub

        Friend WithEvents lblDatabase As System.Windows.Forms.Label
        Friend WithEvents TableFieldSelectorPanel As System.Windows.Forms.Panel
        Friend WithEvents btnBrowse As System.Windows.Forms.Button
        Friend WithEvents cmbDatabase As System.Windows.Forms.ComboBox
        Friend WithEvents cmbTable As System.Windows.Forms.ComboBox
        Friend WithEvents cmbField As System.Windows.Forms.ComboBox
        Friend WithEvents FieldLabel As System.Windows.Forms.Label
        Friend WithEvents lblAdditionalDesc As System.Windows.Forms.Label
        Friend WithEvents lblSubstitutionsLabel As System.Windows.Forms.Label
        Friend WithEvents pnlRight As System.Windows.Forms.Panel
        Friend WithEvents SubVarLabelMiddlePanel As System.Windows.Forms.Panel
        Friend WithEvents SubVarLabelLeftPanel As System.Windows.Forms.Panel
        Friend WithEvents LeftBottomPanel As System.Windows.Forms.Panel
        Friend WithEvents OpenFileDialogPanel As System.Windows.Forms.Panel
        Friend WithEvents RightBottomPanel As System.Windows.Forms.Panel
        Friend WithEvents RegularSubstitutionsPanel As System.Windows.Forms.Panel
        Friend WithEvents lblTableLabel As System.Windows.Forms.Label
        Friend WithEvents DescLabelRightPanel As System.Windows.Forms.Panel
        Friend WithEvents DescriptionLabel As System.Windows.Forms.Label
        Friend WithEvents DatabaseTableFieldGroupPanel As System.Windows.Forms.Panel
        Friend WithEvents RightTopPanel As System.Windows.Forms.Panel
        Friend ConfigXmlNode As System.Xml.XmlNode
        ''' <summary>
        ''' ExistingNewPageFromSearch is a second name for this flag. Assigning True through that
        ''' property makes IsModified True, and setting IsModified changes what the property
        ''' returns.
        ''' </summary>
        Friend IsModified As Boolean
        Friend WithEvents DescLabelLeftPanel As System.Windows.Forms.Panel
        ''' <summary>
        ''' Holds the same text as the GEN prefix that the Select functions write literally into
        ''' their XPath. Changing this constant alone leaves the queries unchanged, and the
        ''' namespace manager passed to them must still bind GEN.
        ''' </summary>
        Friend Const NamespacePrefix As String = "GEN"
        Friend WithEvents lbxSubstitutionValues As System.Windows.Forms.ListBox
        Friend WithEvents ControlsSelectorPanel As System.Windows.Forms.Panel
        Friend WithEvents lblBrowsedFileInfo As System.Windows.Forms.Label
        Friend WithEvents SubstitutionValuesListPanel As System.Windows.Forms.Panel
        Friend WithEvents ChildControlLabel As System.Windows.Forms.Label
        Friend WithEvents lblParentControlLabel As System.Windows.Forms.Label
        Friend WithEvents cmbChildControl As System.Windows.Forms.ComboBox
        Friend WithEvents cmbParentControl As System.Windows.Forms.ComboBox
        ''' <summary>
        ''' Backing field for TableGroupComponentAttributeGroup. Because it is Friend, other code
        ''' can also set it directly without going through the property.
        ''' </summary>
        Friend ComponentGroupValue As GalvaVik.Designer.ComponentDefinitions.ComponentAttributeGroup
        ''' <summary>
        ''' Backing field for the private TableFieldSerializer property.
        ''' </summary>
        Friend XmlSerializerValue As GalvaVik.Designer.ImlParser.IsdXmlSerializer
        Friend DesignerContextValue As GalvaVik.Designer.CodeCustomization
        ''' <summary>
        ''' Backing field for GroupSqlTraceTable. Assigning a new Hashtable through either name
        ''' replaces the table that both of them see.
        ''' </summary>
        Friend SubstitutionTableValue As System.Collections.Hashtable

        Friend WithEvents OpenFileDialog As System.Windows.Forms.OpenFileDialog
        Friend WithEvents pnlSubstitution As System.Windows.Forms.Panel
        Friend WithEvents DatabaseTableFieldGroup1 As FieldSelectorControl

        ''' <summary>
        ''' Backing field for the private XmlNamespaceMgr property. The Select functions take their
        ''' manager as an argument and do not read this field.
        ''' </summary>
        Friend NamespaceManagerValue As System.Xml.XmlNamespaceManager
        Friend Const PleaseSelectText As String = "<Please Select>"
        Friend Const CopiedToText As String = "will be copied to"
        Friend IsReady As Boolean
        Friend IsInitializing As Boolean
        Friend CurrentValue As String
        ''' <summary>
        ''' Searched by GetDatabaseConnection. That search throws while this is still Nothing, or
        ''' when an entry is not a DatabaseConnection.
        ''' </summary>
        Friend DatabaseConnections As System.Collections.ArrayList
        Friend Const InvalidText As String = "Invalid"
        Friend IsUpdating As Boolean

        Friend WithEvents pnlCode As System.Windows.Forms.Panel
        Friend WithEvents pnlMainBottom As System.Windows.Forms.Panel
        Friend WithEvents pnlCodeSyntaxBox As System.Windows.Forms.Panel
        Friend WithEvents custParamStepSyntaxEditor As ActiproSoftware.SyntaxEditor.SyntaxEditor
        Friend WithEvents pnlMainTop As System.Windows.Forms.Panel
        Friend WithEvents LeftPanel As System.Windows.Forms.Panel
        Friend WithEvents pnlMain As System.Windows.Forms.Panel
        Friend WithEvents CodePreviewLabelLeftPanel As System.Windows.Forms.Panel
        Friend WithEvents lblPreview As System.Windows.Forms.Label
        Friend WithEvents SubstitutionVarLabelPanel As System.Windows.Forms.Panel
        Friend WithEvents SubVarLabelRightPanel As System.Windows.Forms.Panel
        Friend WithEvents pnlVarList As System.Windows.Forms.Panel
        Friend WithEvents lstSubstitutions As System.Windows.Forms.ListBox
        Friend WithEvents splitterSubstitutionAndCode As System.Windows.Forms.Splitter
        Friend WithEvents pnlCodePreviewLabelRight As System.Windows.Forms.Panel
        Friend WithEvents pnlCodePreviewLabelMiddle As System.Windows.Forms.Panel
        Friend WithEvents pnlCodePreviewLabel As System.Windows.Forms.Panel

        Friend Property GroupSqlTraceTable() As System.Collections.Hashtable
            Get
                ' This property is another name for SubstitutionTableValue, so both see the same
                ' Hashtable instance.
                Return SubstitutionTableValue
            End Get
            Set(ByVal Value As System.Collections.Hashtable)
                SubstitutionTableValue = Value
            End Set
        End Property

        ''' <summary>
        ''' Plain pass-through to ComponentGroupValue with no checks and no change notification. A
        ''' Nothing value is stored as it is.
        ''' </summary>
        Friend Property TableGroupComponentAttributeGroup() As GalvaVik.Designer.ComponentDefinitions.ComponentAttributeGroup
            Get
                Return ComponentGroupValue
            End Get
            Set(ByVal Value As GalvaVik.Designer.ComponentDefinitions.ComponentAttributeGroup)
                ComponentGroupValue = Value
            End Set
        End Property

        Private Property TableFieldSerializer() As GalvaVik.Designer.ImlParser.IsdXmlSerializer
            Get
                Return XmlSerializerValue
            End Get
            Set(ByVal Value As GalvaVik.Designer.ImlParser.IsdXmlSerializer)
                XmlSerializerValue = Value
            End Set
        End Property

        ''' <summary>
        ''' Plain pass-through. A manager stored here works with the Select functions only if it
        ''' binds the GEN prefix.
        ''' </summary>
        Private Property XmlNamespaceMgr() As System.Xml.XmlNamespaceManager
            Get
                Return NamespaceManagerValue
            End Get
            Set(ByVal Value As System.Xml.XmlNamespaceManager)
                NamespaceManagerValue = Value
            End Set
        End Property

        ''' <param name="node">The starting point of the select node</param>
        ''' <param name="nodename">The node name to find the specific node(s)</param>
        ''' <param name="nodeid">The id to find the specific node(s)</param>
        Friend Function SelectNodeList(ByVal node As System.Xml.XmlNode, ByVal nodename As String, ByVal nodeid As String, ByVal xnm As System.Xml.XmlNamespaceManager) As System.Xml.XmlNodeList
            ' Searches only descendants of node, and the GEN prefix must be bound in xnm or the
            ' XPath query fails. The name is upper-cased, so "field" becomes ".//GEN:FIELD" and
            ' only upper-case element names match. nodename must not be Nothing.
            Dim xpathstring As String = ".//GEN:" & StringUtils.InvariantUCase(nodename.ToUpper())
            ' A Nothing or blank nodeid drops the name filter, returning every element of that
            ' name. Otherwise "Name1" gives ".//GEN:FIELD[@GEN:NAME='Name1']", where the NAME
            ' attribute must also be in the GEN namespace.
            If Not nodeid Is Nothing AndAlso nodeid.Trim() <> "" Then
                ' nodeid is placed verbatim between single quotes, so it must not contain an
                ' apostrophe. A value such as "a'b" ends the literal early, and SelectNodes throws
                ' an XPathException on the malformed expression.
                xpathstring = xpathstring + "[@GEN:NAME='" & nodeid + "']"
            End If

            ' When nothing matches, SelectNodes returns an empty XmlNodeList rather than Nothing,
            ' so callers can loop over the result without a null check.
            Return node.SelectNodes(xpathstring, xnm)
        End Function

        Friend Function SelectElement(ByVal node As System.Xml.XmlNode, ByVal nodename As String, ByVal nodeid As String, ByVal xnm As System.Xml.XmlNamespaceManager) As System.Xml.XmlElement
            ' As in SelectNodeList, nodename.ToUpper throws a NullReferenceException when nodename
            ' is Nothing.
            Dim xpathstring As String = ".//GEN:" & StringUtils.InvariantUCase(nodename.ToUpper())
            If Not nodeid Is Nothing AndAlso nodeid.Trim() <> "" Then
                xpathstring = xpathstring + "[@GEN:NAME='" & nodeid + "']"
            End If

            ' Returns the first match in document order, or Nothing when none matches.
            Return CType(node.SelectSingleNode(xpathstring, xnm), System.Xml.XmlElement)
        End Function

        Friend Function SelectNode(ByVal node As System.Xml.XmlNode, ByVal nodename As String, ByVal nodeid As String, ByVal xnm As System.Xml.XmlNamespaceManager) As System.Xml.XmlNode
            ' Worked cases: nodename "" with nodeid "Id1" gives ".//GEN:*[@GEN:NAME='Id1']", which
            ' matches any GEN element with that name. "" with "" gives ".//GEN:*", the first GEN
            ' element below node.
            Dim xpathstring As String = ".//GEN:*"
            ' An empty nodename matches any GEN element, so only nodeid narrows the search.
            ' nodename must not be Nothing.
            If Not nodename.Equals("") Then
                xpathstring = ".//GEN:" & StringUtils.InvariantUCase(nodename.ToUpper())
            End If
            If Not nodeid Is Nothing AndAlso nodeid.Trim() <> "" Then
                xpathstring = xpathstring + "[@GEN:NAME='" & nodeid + "']"
            End If

            ' Unlike SelectElement, this returns the node without casting it, so it never fails on
            ' the type of the match.
            Return node.SelectSingleNode(xpathstring, xnm)
        End Function

        Friend Function SelectNodeListByName(ByVal node As System.Xml.XmlNode, ByVal nodeid As String, ByVal xnm As System.Xml.XmlNamespaceManager) As System.Xml.XmlNodeList
            ' With a blank nodeid this returns every GEN element below node.
            Dim xpathstring As String = ".//GEN:*"
            ' Uses the same filter as the other Select functions. nodeid "Id1" gives
            ' ".//GEN:*[@GEN:NAME='Id1']", which matches every GEN element below node with that
            ' NAME, whatever its element name.
            If Not nodeid Is Nothing AndAlso nodeid.Trim() <> "" Then
                xpathstring = xpathstring + "[@GEN:NAME='" & nodeid + "']"
            End If

            Return node.SelectNodes(xpathstring, xnm)
        End Function

        ''' <summary>
        ''' The comparison is case-sensitive against "TEMPLATE" and "GROUP", so callers must pass
        ''' upper-cased names. For example, "Template" returns True.
        ''' </summary>
        Friend Function IsNotStructuralName(ByVal tname As String) As Boolean
            ' ToUpper is applied to each Case value, so the labels are "TEMPLATE" and "GROUP".
            ' Only those two exact strings give False. An empty string gives True, and so does
            ' Nothing, because Visual Basic compares it as an empty string.
            Select Case tname
                Case "Template".ToUpper, "Group".ToUpper
                    Return False
                Case Else
                    Return True
            End Select
        End Function

        Private Sub RefreshTableGroupGrid()
            ' Only forwards to LoadTableGroupGrid, so the refresh behaviour and its preconditions
            ' are those of that method.
            Me.LoadTableGroupGrid()
        End Sub

        ''' <summary>
        ''' Decides which panel is to be used for the table group property dialog.
        '''     Group-Table OR Templates and Groups.
        ''' </summary>
        Private Sub CorrectPanelForTableGroups(ByVal showgrouptable As Boolean)
            ' Exactly one of the two panels is visible at any time.
            Me.DatabaseTableFieldGroupPanel.Visible = showgrouptable
            Me.RegularSubstitutionsPanel.Visible = Not showgrouptable
        End Sub

        ''' <summary>
        ''' This reads and writes IsModified directly and keeps no separate state.
        ''' </summary>
        Friend Property ExistingNewPageFromSearch() As Boolean
            Get
                Return IsModified
            End Get
            Set(ByVal Value As Boolean)
                IsModified = Value
            End Set
        End Property

        ''' <summary>
        ''' Returns the zero-based index of the first item whose Value matches searchstr ignoring
        ''' case, or -1 when nothing matches. Every item must be a ListItem, or the loop conversion
        ''' throws.
        ''' </summary>
        Private Function GetAttributePosition(ByVal substitutions As System.Windows.Forms.ListBox, ByVal searchstr As String) As Integer
            ' For Each gives no index, so counter is advanced by hand after each item that does
            ' not match. It always equals the index of the item being tested.
            Dim counter As Integer = 0
            Dim n As System.Web.UI.WebControls.ListItem
            ' Items are compared on ListItem.Value, not on their display text. For example, Values
            ' "Id", "Name", "Code" with searchstr "NAME" return 1, and an empty list returns -1 at
            ' once.
            For Each n In substitutions.Items
                If StringUtils.InvariantLCase(n.Value) = StringUtils.InvariantLCase(searchstr) Then
                    Return counter
                End If
                counter = counter + 1
            Next
            Return -1
        End Function

        Private Sub lstSubstitutions_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        End Sub

        ''' <summary>
        ''' This is a linear, case-sensitive search on ConnectionName in which the first match wins
        ''' and Nothing means not found. DatabaseConnections must be set and hold only
        ''' DatabaseConnection objects.
        ''' </summary>
        Private Function GetDatabaseConnection(ByVal connection_name As String) As BaseClasses.Configuration.DatabaseConnection
            ' The enumerator throws an InvalidOperationException if DatabaseConnections is changed
            ' while the search is running.
            Dim i As System.Collections.IEnumerator = Me.DatabaseConnections.GetEnumerator
            While i.MoveNext
                ' A Nothing entry casts to Nothing, and reading dbc.ConnectionName on the next
                ' line then throws a NullReferenceException.
                Dim dbc As BaseClasses.Configuration.DatabaseConnection = CType(i.Current, BaseClasses.Configuration.DatabaseConnection)
                If dbc.ConnectionName = connection_name Then
                    Return dbc
                End If
            End While
            ' Reached when no ConnectionName matches, which includes an empty DatabaseConnections.
            Return Nothing
        End Function

        ''' <summary>
        ''' Every control field stays Nothing until InitializeComponent runs here, so no member that
        ''' touches the controls may be used before construction finishes.
        ''' </summary>
        Public Sub New()
            ' The CodeEditorStep constructor runs first, before any control of this class exists.
            MyBase.New()
            'This call is required by the Windows Form Designer.
            InitializeComponent()
        End Sub

        'Required by the Windows Form Designer: creates the controls the class uses.
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.components = New System.ComponentModel.Container()
            Me.lblDatabase = New System.Windows.Forms.Label()
            Me.TableFieldSelectorPanel = New System.Windows.Forms.Panel()
            Me.btnBrowse = New System.Windows.Forms.Button()
            Me.cmbDatabase = New System.Windows.Forms.ComboBox()
            Me.cmbTable = New System.Windows.Forms.ComboBox()
            Me.cmbField = New System.Windows.Forms.ComboBox()
            Me.FieldLabel = New System.Windows.Forms.Label()
            Me.lblAdditionalDesc = New System.Windows.Forms.Label()
            Me.lblSubstitutionsLabel = New System.Windows.Forms.Label()
            Me.pnlRight = New System.Windows.Forms.Panel()
            Me.SubVarLabelMiddlePanel = New System.Windows.Forms.Panel()
            Me.SubVarLabelLeftPanel = New System.Windows.Forms.Panel()
            Me.LeftBottomPanel = New System.Windows.Forms.Panel()
            Me.OpenFileDialogPanel = New System.Windows.Forms.Panel()
            Me.RightBottomPanel = New System.Windows.Forms.Panel()
            Me.RegularSubstitutionsPanel = New System.Windows.Forms.Panel()
            Me.lblTableLabel = New System.Windows.Forms.Label()
            Me.DescLabelRightPanel = New System.Windows.Forms.Panel()
            Me.DescriptionLabel = New System.Windows.Forms.Label()
            Me.DatabaseTableFieldGroupPanel = New System.Windows.Forms.Panel()
            Me.RightTopPanel = New System.Windows.Forms.Panel()
            Me.DescLabelLeftPanel = New System.Windows.Forms.Panel()
            Me.lbxSubstitutionValues = New System.Windows.Forms.ListBox()
            Me.ControlsSelectorPanel = New System.Windows.Forms.Panel()
            Me.lblBrowsedFileInfo = New System.Windows.Forms.Label()
            Me.SubstitutionValuesListPanel = New System.Windows.Forms.Panel()
            Me.ChildControlLabel = New System.Windows.Forms.Label()
            Me.lblParentControlLabel = New System.Windows.Forms.Label()
            Me.cmbChildControl = New System.Windows.Forms.ComboBox()
            Me.cmbParentControl = New System.Windows.Forms.ComboBox()
            Me.OpenFileDialog = New System.Windows.Forms.OpenFileDialog()
            Me.pnlSubstitution = New System.Windows.Forms.Panel()
            Me.pnlCode = New System.Windows.Forms.Panel()
            Me.pnlMainBottom = New System.Windows.Forms.Panel()
            Me.pnlCodeSyntaxBox = New System.Windows.Forms.Panel()
            Me.pnlMainTop = New System.Windows.Forms.Panel()
            Me.LeftPanel = New System.Windows.Forms.Panel()
            Me.pnlMain = New System.Windows.Forms.Panel()
            Me.CodePreviewLabelLeftPanel = New System.Windows.Forms.Panel()
            Me.lblPreview = New System.Windows.Forms.Label()
            Me.SubstitutionVarLabelPanel = New System.Windows.Forms.Panel()
            Me.SubVarLabelRightPanel = New System.Windows.Forms.Panel()
            Me.pnlVarList = New System.Windows.Forms.Panel()
            Me.lstSubstitutions = New System.Windows.Forms.ListBox()
            Me.splitterSubstitutionAndCode = New System.Windows.Forms.Splitter()
            Me.pnlCodePreviewLabelRight = New System.Windows.Forms.Panel()
            Me.pnlCodePreviewLabelMiddle = New System.Windows.Forms.Panel()
            Me.pnlCodePreviewLabel = New System.Windows.Forms.Panel()
            Me.SuspendLayout()
            '
            'lblDatabase
            '
            Me.lblDatabase.Name = "lblDatabase"
            Me.lblDatabase.Location = New System.Drawing.Point(8, 8)
            Me.lblDatabase.Size = New System.Drawing.Size(320, 20)
            Me.lblDatabase.TabIndex = 0
            Me.lblDatabase.Text = "Database"
            Me.Controls.Add(Me.lblDatabase)
            '
            'TableFieldSelectorPanel
            '
            Me.TableFieldSelectorPanel.Name = "TableFieldSelectorPanel"
            Me.TableFieldSelectorPanel.Location = New System.Drawing.Point(8, 34)
            Me.TableFieldSelectorPanel.Size = New System.Drawing.Size(320, 96)
            Me.TableFieldSelectorPanel.TabIndex = 1
            Me.Controls.Add(Me.TableFieldSelectorPanel)
            '
            'btnBrowse
            '
            Me.btnBrowse.Name = "btnBrowse"
            Me.btnBrowse.Location = New System.Drawing.Point(8, 136)
            Me.btnBrowse.Size = New System.Drawing.Size(90, 24)
            Me.btnBrowse.TabIndex = 2
            Me.btnBrowse.Text = "Browse"
            Me.Controls.Add(Me.btnBrowse)
            '
            'cmbDatabase
            '
            Me.cmbDatabase.Name = "cmbDatabase"
            Me.cmbDatabase.Location = New System.Drawing.Point(8, 166)
            Me.cmbDatabase.Size = New System.Drawing.Size(320, 21)
            Me.cmbDatabase.TabIndex = 3
            Me.Controls.Add(Me.cmbDatabase)
            '
            'cmbTable
            '
            Me.cmbTable.Name = "cmbTable"
            Me.cmbTable.Location = New System.Drawing.Point(8, 193)
            Me.cmbTable.Size = New System.Drawing.Size(320, 21)
            Me.cmbTable.TabIndex = 4
            Me.Controls.Add(Me.cmbTable)
            '
            'cmbField
            '
            Me.cmbField.Name = "cmbField"
            Me.cmbField.Location = New System.Drawing.Point(8, 220)
            Me.cmbField.Size = New System.Drawing.Size(320, 21)
            Me.cmbField.TabIndex = 5
            Me.Controls.Add(Me.cmbField)
            '
            'FieldLabel
            '
            Me.FieldLabel.Name = "FieldLabel"
            Me.FieldLabel.Location = New System.Drawing.Point(8, 247)
            Me.FieldLabel.Size = New System.Drawing.Size(320, 20)
            Me.FieldLabel.TabIndex = 6
            Me.FieldLabel.Text = "Field"
            Me.Controls.Add(Me.FieldLabel)
            '
            'lblAdditionalDesc
            '
            Me.lblAdditionalDesc.Name = "lblAdditionalDesc"
            Me.lblAdditionalDesc.Location = New System.Drawing.Point(8, 273)
            Me.lblAdditionalDesc.Size = New System.Drawing.Size(320, 20)
            Me.lblAdditionalDesc.TabIndex = 7
            Me.lblAdditionalDesc.Text = "Additional Desc"
            Me.Controls.Add(Me.lblAdditionalDesc)
            '
            'lblSubstitutionsLabel
            '
            Me.lblSubstitutionsLabel.Name = "lblSubstitutionsLabel"
            Me.lblSubstitutionsLabel.Location = New System.Drawing.Point(8, 299)
            Me.lblSubstitutionsLabel.Size = New System.Drawing.Size(320, 20)
            Me.lblSubstitutionsLabel.TabIndex = 8
            Me.lblSubstitutionsLabel.Text = "Substitutions"
            Me.Controls.Add(Me.lblSubstitutionsLabel)
            '
            'pnlRight
            '
            Me.pnlRight.Name = "pnlRight"
            Me.pnlRight.Location = New System.Drawing.Point(8, 325)
            Me.pnlRight.Size = New System.Drawing.Size(320, 96)
            Me.pnlRight.TabIndex = 9
            Me.Controls.Add(Me.pnlRight)
            '
            'SubVarLabelMiddlePanel
            '
            Me.SubVarLabelMiddlePanel.Name = "SubVarLabelMiddlePanel"
            Me.SubVarLabelMiddlePanel.Location = New System.Drawing.Point(8, 427)
            Me.SubVarLabelMiddlePanel.Size = New System.Drawing.Size(320, 96)
            Me.SubVarLabelMiddlePanel.TabIndex = 10
            Me.Controls.Add(Me.SubVarLabelMiddlePanel)
            '
            'SubVarLabelLeftPanel
            '
            Me.SubVarLabelLeftPanel.Name = "SubVarLabelLeftPanel"
            Me.SubVarLabelLeftPanel.Location = New System.Drawing.Point(8, 529)
            Me.SubVarLabelLeftPanel.Size = New System.Drawing.Size(320, 96)
            Me.SubVarLabelLeftPanel.TabIndex = 11
            Me.Controls.Add(Me.SubVarLabelLeftPanel)
            '
            'LeftBottomPanel
            '
            Me.LeftBottomPanel.Name = "LeftBottomPanel"
            Me.LeftBottomPanel.Location = New System.Drawing.Point(8, 631)
            Me.LeftBottomPanel.Size = New System.Drawing.Size(320, 96)
            Me.LeftBottomPanel.TabIndex = 12
            Me.Controls.Add(Me.LeftBottomPanel)
            '
            'OpenFileDialogPanel
            '
            Me.OpenFileDialogPanel.Name = "OpenFileDialogPanel"
            Me.OpenFileDialogPanel.Location = New System.Drawing.Point(8, 733)
            Me.OpenFileDialogPanel.Size = New System.Drawing.Size(320, 96)
            Me.OpenFileDialogPanel.TabIndex = 13
            Me.Controls.Add(Me.OpenFileDialogPanel)
            '
            'RightBottomPanel
            '
            Me.RightBottomPanel.Name = "RightBottomPanel"
            Me.RightBottomPanel.Location = New System.Drawing.Point(8, 835)
            Me.RightBottomPanel.Size = New System.Drawing.Size(320, 96)
            Me.RightBottomPanel.TabIndex = 14
            Me.Controls.Add(Me.RightBottomPanel)
            '
            'RegularSubstitutionsPanel
            '
            Me.RegularSubstitutionsPanel.Name = "RegularSubstitutionsPanel"
            Me.RegularSubstitutionsPanel.Location = New System.Drawing.Point(8, 937)
            Me.RegularSubstitutionsPanel.Size = New System.Drawing.Size(320, 96)
            Me.RegularSubstitutionsPanel.TabIndex = 15
            Me.Controls.Add(Me.RegularSubstitutionsPanel)
            '
            'lblTableLabel
            '
            Me.lblTableLabel.Name = "lblTableLabel"
            Me.lblTableLabel.Location = New System.Drawing.Point(8, 1039)
            Me.lblTableLabel.Size = New System.Drawing.Size(320, 20)
            Me.lblTableLabel.TabIndex = 16
            Me.lblTableLabel.Text = "Table"
            Me.Controls.Add(Me.lblTableLabel)
            '
            'DescLabelRightPanel
            '
            Me.DescLabelRightPanel.Name = "DescLabelRightPanel"
            Me.DescLabelRightPanel.Location = New System.Drawing.Point(8, 1065)
            Me.DescLabelRightPanel.Size = New System.Drawing.Size(320, 96)
            Me.DescLabelRightPanel.TabIndex = 17
            Me.Controls.Add(Me.DescLabelRightPanel)
            '
            'DescriptionLabel
            '
            Me.DescriptionLabel.Name = "DescriptionLabel"
            Me.DescriptionLabel.Location = New System.Drawing.Point(8, 1167)
            Me.DescriptionLabel.Size = New System.Drawing.Size(320, 20)
            Me.DescriptionLabel.TabIndex = 18
            Me.DescriptionLabel.Text = "Description"
            Me.Controls.Add(Me.DescriptionLabel)
            '
            'DatabaseTableFieldGroupPanel
            '
            Me.DatabaseTableFieldGroupPanel.Name = "DatabaseTableFieldGroupPanel"
            Me.DatabaseTableFieldGroupPanel.Location = New System.Drawing.Point(8, 1193)
            Me.DatabaseTableFieldGroupPanel.Size = New System.Drawing.Size(320, 96)
            Me.DatabaseTableFieldGroupPanel.TabIndex = 19
            Me.Controls.Add(Me.DatabaseTableFieldGroupPanel)
            '
            'RightTopPanel
            '
            Me.RightTopPanel.Name = "RightTopPanel"
            Me.RightTopPanel.Location = New System.Drawing.Point(8, 1295)
            Me.RightTopPanel.Size = New System.Drawing.Size(320, 96)
            Me.RightTopPanel.TabIndex = 20
            Me.Controls.Add(Me.RightTopPanel)
            '
            'DescLabelLeftPanel
            '
            Me.DescLabelLeftPanel.Name = "DescLabelLeftPanel"
            Me.DescLabelLeftPanel.Location = New System.Drawing.Point(8, 1397)
            Me.DescLabelLeftPanel.Size = New System.Drawing.Size(320, 96)
            Me.DescLabelLeftPanel.TabIndex = 21
            Me.Controls.Add(Me.DescLabelLeftPanel)
            '
            'lbxSubstitutionValues
            '
            Me.lbxSubstitutionValues.Name = "lbxSubstitutionValues"
            Me.lbxSubstitutionValues.Location = New System.Drawing.Point(8, 1499)
            Me.lbxSubstitutionValues.Size = New System.Drawing.Size(320, 96)
            Me.lbxSubstitutionValues.TabIndex = 22
            Me.Controls.Add(Me.lbxSubstitutionValues)
            '
            'ControlsSelectorPanel
            '
            Me.ControlsSelectorPanel.Name = "ControlsSelectorPanel"
            Me.ControlsSelectorPanel.Location = New System.Drawing.Point(8, 1601)
            Me.ControlsSelectorPanel.Size = New System.Drawing.Size(320, 96)
            Me.ControlsSelectorPanel.TabIndex = 23
            Me.Controls.Add(Me.ControlsSelectorPanel)
            '
            'lblBrowsedFileInfo
            '
            Me.lblBrowsedFileInfo.Name = "lblBrowsedFileInfo"
            Me.lblBrowsedFileInfo.Location = New System.Drawing.Point(8, 1703)
            Me.lblBrowsedFileInfo.Size = New System.Drawing.Size(320, 20)
            Me.lblBrowsedFileInfo.TabIndex = 24
            Me.lblBrowsedFileInfo.Text = "Browsed File Info"
            Me.Controls.Add(Me.lblBrowsedFileInfo)
            '
            'SubstitutionValuesListPanel
            '
            Me.SubstitutionValuesListPanel.Name = "SubstitutionValuesListPanel"
            Me.SubstitutionValuesListPanel.Location = New System.Drawing.Point(8, 1729)
            Me.SubstitutionValuesListPanel.Size = New System.Drawing.Size(320, 96)
            Me.SubstitutionValuesListPanel.TabIndex = 25
            Me.Controls.Add(Me.SubstitutionValuesListPanel)
            '
            'ChildControlLabel
            '
            Me.ChildControlLabel.Name = "ChildControlLabel"
            Me.ChildControlLabel.Location = New System.Drawing.Point(8, 1831)
            Me.ChildControlLabel.Size = New System.Drawing.Size(320, 20)
            Me.ChildControlLabel.TabIndex = 26
            Me.ChildControlLabel.Text = "Child Control"
            Me.Controls.Add(Me.ChildControlLabel)
            '
            'lblParentControlLabel
            '
            Me.lblParentControlLabel.Name = "lblParentControlLabel"
            Me.lblParentControlLabel.Location = New System.Drawing.Point(8, 1857)
            Me.lblParentControlLabel.Size = New System.Drawing.Size(320, 20)
            Me.lblParentControlLabel.TabIndex = 27
            Me.lblParentControlLabel.Text = "Parent Control"
            Me.Controls.Add(Me.lblParentControlLabel)
            '
            'cmbChildControl
            '
            Me.cmbChildControl.Name = "cmbChildControl"
            Me.cmbChildControl.Location = New System.Drawing.Point(8, 1883)
            Me.cmbChildControl.Size = New System.Drawing.Size(320, 21)
            Me.cmbChildControl.TabIndex = 28
            Me.Controls.Add(Me.cmbChildControl)
            '
            'cmbParentControl
            '
            Me.cmbParentControl.Name = "cmbParentControl"
            Me.cmbParentControl.Location = New System.Drawing.Point(8, 1910)
            Me.cmbParentControl.Size = New System.Drawing.Size(320, 21)
            Me.cmbParentControl.TabIndex = 29
            Me.Controls.Add(Me.cmbParentControl)
            '
            'pnlSubstitution
            '
            Me.pnlSubstitution.Name = "pnlSubstitution"
            Me.pnlSubstitution.Location = New System.Drawing.Point(8, 1937)
            Me.pnlSubstitution.Size = New System.Drawing.Size(320, 96)
            Me.pnlSubstitution.TabIndex = 30
            Me.Controls.Add(Me.pnlSubstitution)
            '
            'pnlCode
            '
            Me.pnlCode.Name = "pnlCode"
            Me.pnlCode.Location = New System.Drawing.Point(8, 2039)
            Me.pnlCode.Size = New System.Drawing.Size(320, 96)
            Me.pnlCode.TabIndex = 31
            Me.Controls.Add(Me.pnlCode)
            '
            'pnlMainBottom
            '
            Me.pnlMainBottom.Name = "pnlMainBottom"
            Me.pnlMainBottom.Location = New System.Drawing.Point(8, 2141)
            Me.pnlMainBottom.Size = New System.Drawing.Size(320, 96)
            Me.pnlMainBottom.TabIndex = 32
            Me.Controls.Add(Me.pnlMainBottom)
            '
            'pnlCodeSyntaxBox
            '
            Me.pnlCodeSyntaxBox.Name = "pnlCodeSyntaxBox"
            Me.pnlCodeSyntaxBox.Location = New System.Drawing.Point(8, 2243)
            Me.pnlCodeSyntaxBox.Size = New System.Drawing.Size(320, 96)
            Me.pnlCodeSyntaxBox.TabIndex = 33
            Me.Controls.Add(Me.pnlCodeSyntaxBox)
            '
            'pnlMainTop
            '
            Me.pnlMainTop.Name = "pnlMainTop"
            Me.pnlMainTop.Location = New System.Drawing.Point(8, 2345)
            Me.pnlMainTop.Size = New System.Drawing.Size(320, 96)
            Me.pnlMainTop.TabIndex = 34
            Me.Controls.Add(Me.pnlMainTop)
            '
            'LeftPanel
            '
            Me.LeftPanel.Name = "LeftPanel"
            Me.LeftPanel.Location = New System.Drawing.Point(8, 2447)
            Me.LeftPanel.Size = New System.Drawing.Size(320, 96)
            Me.LeftPanel.TabIndex = 35
            Me.Controls.Add(Me.LeftPanel)
            '
            'pnlMain
            '
            Me.pnlMain.Name = "pnlMain"
            Me.pnlMain.Location = New System.Drawing.Point(8, 2549)
            Me.pnlMain.Size = New System.Drawing.Size(320, 96)
            Me.pnlMain.TabIndex = 36
            Me.Controls.Add(Me.pnlMain)
            '
            'CodePreviewLabelLeftPanel
            '
            Me.CodePreviewLabelLeftPanel.Name = "CodePreviewLabelLeftPanel"
            Me.CodePreviewLabelLeftPanel.Location = New System.Drawing.Point(8, 2651)
            Me.CodePreviewLabelLeftPanel.Size = New System.Drawing.Size(320, 96)
            Me.CodePreviewLabelLeftPanel.TabIndex = 37
            Me.Controls.Add(Me.CodePreviewLabelLeftPanel)
            '
            'lblPreview
            '
            Me.lblPreview.Name = "lblPreview"
            Me.lblPreview.Location = New System.Drawing.Point(8, 2753)
            Me.lblPreview.Size = New System.Drawing.Size(320, 20)
            Me.lblPreview.TabIndex = 38
            Me.lblPreview.Text = "Preview"
            Me.Controls.Add(Me.lblPreview)
            '
            'SubstitutionVarLabelPanel
            '
            Me.SubstitutionVarLabelPanel.Name = "SubstitutionVarLabelPanel"
            Me.SubstitutionVarLabelPanel.Location = New System.Drawing.Point(8, 2779)
            Me.SubstitutionVarLabelPanel.Size = New System.Drawing.Size(320, 96)
            Me.SubstitutionVarLabelPanel.TabIndex = 39
            Me.Controls.Add(Me.SubstitutionVarLabelPanel)
            '
            'SubVarLabelRightPanel
            '
            Me.SubVarLabelRightPanel.Name = "SubVarLabelRightPanel"
            Me.SubVarLabelRightPanel.Location = New System.Drawing.Point(8, 2881)
            Me.SubVarLabelRightPanel.Size = New System.Drawing.Size(320, 96)
            Me.SubVarLabelRightPanel.TabIndex = 40
            Me.Controls.Add(Me.SubVarLabelRightPanel)
            '
            'pnlVarList
            '
            Me.pnlVarList.Name = "pnlVarList"
            Me.pnlVarList.Location = New System.Drawing.Point(8, 2983)
            Me.pnlVarList.Size = New System.Drawing.Size(320, 96)
            Me.pnlVarList.TabIndex = 41
            Me.Controls.Add(Me.pnlVarList)
            '
            'lstSubstitutions
            '
            Me.lstSubstitutions.Name = "lstSubstitutions"
            Me.lstSubstitutions.Location = New System.Drawing.Point(8, 3085)
            Me.lstSubstitutions.Size = New System.Drawing.Size(320, 96)
            Me.lstSubstitutions.TabIndex = 42
            Me.Controls.Add(Me.lstSubstitutions)
            '
            'splitterSubstitutionAndCode
            '
            Me.splitterSubstitutionAndCode.Name = "splitterSubstitutionAndCode"
            Me.splitterSubstitutionAndCode.Location = New System.Drawing.Point(8, 3187)
            Me.splitterSubstitutionAndCode.Size = New System.Drawing.Size(320, 3)
            Me.splitterSubstitutionAndCode.TabIndex = 43
            Me.Controls.Add(Me.splitterSubstitutionAndCode)
            '
            'pnlCodePreviewLabelRight
            '
            Me.pnlCodePreviewLabelRight.Name = "pnlCodePreviewLabelRight"
            Me.pnlCodePreviewLabelRight.Location = New System.Drawing.Point(8, 3196)
            Me.pnlCodePreviewLabelRight.Size = New System.Drawing.Size(320, 96)
            Me.pnlCodePreviewLabelRight.TabIndex = 44
            Me.Controls.Add(Me.pnlCodePreviewLabelRight)
            '
            'pnlCodePreviewLabelMiddle
            '
            Me.pnlCodePreviewLabelMiddle.Name = "pnlCodePreviewLabelMiddle"
            Me.pnlCodePreviewLabelMiddle.Location = New System.Drawing.Point(8, 3298)
            Me.pnlCodePreviewLabelMiddle.Size = New System.Drawing.Size(320, 96)
            Me.pnlCodePreviewLabelMiddle.TabIndex = 45
            Me.Controls.Add(Me.pnlCodePreviewLabelMiddle)
            '
            'pnlCodePreviewLabel
            '
            Me.pnlCodePreviewLabel.Name = "pnlCodePreviewLabel"
            Me.pnlCodePreviewLabel.Location = New System.Drawing.Point(8, 3400)
            Me.pnlCodePreviewLabel.Size = New System.Drawing.Size(320, 96)
            Me.pnlCodePreviewLabel.TabIndex = 46
            Me.Controls.Add(Me.pnlCodePreviewLabel)
            '
            'SubstitutionEditorControl
            '
            Me.DatabaseTableFieldGroup1 = New FieldSelectorControl()
            Me.DatabaseTableFieldGroup1.Name = "DatabaseTableFieldGroup1"
            Me.DatabaseTableFieldGroup1.Location = New System.Drawing.Point(8, 3502)
            Me.DatabaseTableFieldGroup1.Size = New System.Drawing.Size(320, 96)
            Me.Controls.Add(Me.DatabaseTableFieldGroup1)
            Me.custParamStepSyntaxEditor = New ActiproSoftware.SyntaxEditor.SyntaxEditor()
            Me.custParamStepSyntaxEditor.Name = "custParamStepSyntaxEditor"
            Me.custParamStepSyntaxEditor.Location = New System.Drawing.Point(8, 3604)
            Me.custParamStepSyntaxEditor.Size = New System.Drawing.Size(320, 96)
            Me.Controls.Add(Me.custParamStepSyntaxEditor)
            Me.AutoScroll = True
            Me.Size = New System.Drawing.Size(480, 640)
            Me.Name = "SubstitutionEditorControl"
            Me.ResumeLayout(False)
        End Sub
    End Class

End Namespace
