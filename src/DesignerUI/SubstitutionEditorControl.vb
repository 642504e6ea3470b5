Option Explicit On 

Imports BaseClasses.Utils
Imports BaseClasses.Utils.StringUtils

Namespace DesignerUI
    Partial Class SubstitutionEditorControl
        Inherits CodeEditorStep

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
        Friend IsModified As Boolean
        Friend WithEvents DescLabelLeftPanel As System.Windows.Forms.Panel
        Friend Const NamespacePrefix As String = "GEN"
        Friend WithEvents lbxSubstitutionValues As System.Windows.Forms.ListBox
        Friend WithEvents ControlsSelectorPanel As System.Windows.Forms.Panel
        Friend WithEvents lblBrowsedFileInfo As System.Windows.Forms.Label
        Friend WithEvents SubstitutionValuesListPanel As System.Windows.Forms.Panel
        Friend WithEvents ChildControlLabel As System.Windows.Forms.Label
        Friend WithEvents lblParentControlLabel As System.Windows.Forms.Label
        Friend WithEvents cmbChildControl As System.Windows.Forms.ComboBox
        Friend WithEvents cmbParentControl As System.Windows.Forms.ComboBox
        Friend ComponentGroupValue As GalvaVik.Designer.ComponentDefinitions.ComponentAttributeGroup
        Friend XmlSerializerValue As GalvaVik.Designer.ImlParser.IsdXmlSerializer
        Friend DesignerContextValue As GalvaVik.Designer.CustomizationLoader
        Friend SubstitutionTableValue As System.Collections.Hashtable

        Friend WithEvents OpenFileDialog As System.Windows.Forms.OpenFileDialog
        Friend WithEvents pnlSubstitution As System.Windows.Forms.Panel
        Friend WithEvents DatabaseTableFieldGroup1 As FieldSelectorControl

        Friend NamespaceManagerValue As System.Xml.XmlNamespaceManager
        Friend Const PleaseSelectText As String = "<Please Select>"
        Friend Const CopiedToText As String = "will be copied to"
        Friend IsReady As Boolean
        Friend IsInitializing As Boolean
        Friend CurrentValue As String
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
                xpathstring = xpathstring + "[@GEN:NAME='" & nodeid + "']"
            End If

            Return node.SelectNodes(xpathstring, xnm)
        End Function

        Friend Function SelectElement(ByVal node As System.Xml.XmlNode, ByVal nodename As String, ByVal nodeid As String, ByVal xnm As System.Xml.XmlNamespaceManager) As System.Xml.XmlElement
            Dim xpathstring As String = ".//GEN:" & StringUtils.InvariantUCase(nodename.ToUpper())
            If Not nodeid Is Nothing AndAlso nodeid.Trim() <> "" Then
                xpathstring = xpathstring + "[@GEN:NAME='" & nodeid + "']"
            End If

            ' Returns the first match in document order, or Nothing when none matches.
            Return CType(node.SelectSingleNode(xpathstring, xnm), System.Xml.XmlElement)
        End Function

        Friend Function SelectNode(ByVal node As System.Xml.XmlNode, ByVal nodename As String, ByVal nodeid As String, ByVal xnm As System.Xml.XmlNamespaceManager) As System.Xml.XmlNode
            Dim xpathstring As String = ".//GEN:*"
            ' An empty nodename matches any GEN element, so only nodeid narrows the search.
            ' nodename must not be Nothing.
            If Not nodename.Equals("") Then
                xpathstring = ".//GEN:" & StringUtils.InvariantUCase(nodename.ToUpper())
            End If
            If Not nodeid Is Nothing AndAlso nodeid.Trim() <> "" Then
                xpathstring = xpathstring + "[@GEN:NAME='" & nodeid + "']"
            End If

            Return node.SelectSingleNode(xpathstring, xnm)
        End Function

        Friend Function SelectNodeListByName(ByVal node As System.Xml.XmlNode, ByVal nodeid As String, ByVal xnm As System.Xml.XmlNamespaceManager) As System.Xml.XmlNodeList
            ' With a blank nodeid this returns every GEN element below node.
            Dim xpathstring As String = ".//GEN:*"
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
            Select Case tname
                Case "Template".ToUpper, "Group".ToUpper
                    Return False
                Case Else
                    Return True
            End Select
        End Function

        Private Sub RefreshTableGroupGrid()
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
            Dim counter As Integer = 0
            Dim n As System.Web.UI.WebControls.ListItem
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
            Dim i As System.Collections.IEnumerator = Me.DatabaseConnections.GetEnumerator
            While i.MoveNext
                Dim dbc As BaseClasses.Configuration.DatabaseConnection = CType(i.Current, BaseClasses.Configuration.DatabaseConnection)
                If dbc.ConnectionName = connection_name Then
                    Return dbc
                End If
            End While
            Return Nothing
        End Function
    End Class

End Namespace
