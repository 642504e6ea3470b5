' Holds the fields and helper logic of a wizard step for picking panels: a multi-select tree on
' the left and a list box of chosen entries on the right. Helpers class each tree node by
' comparing its text, or its parent's text, with four group labels and four suffixes. The nested
' comparer orders nodes by the same labels. Hashtables keyed or valued by node text link nodes to
' their data, tags and panel names, so RemoveDuplicateNodes must update them with every rename.
' UpdateStepCompletion runs on each selection change in the right list and passes the completion
' state on to the wizard.
Imports GalvaVik.Designer

Namespace DesignerUI

Partial Friend Class PanelSelectionEditor
    Inherits PanelWizardStep

#Region " Windows Form Designer generated code "

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' These label and suffix strings are matched against node text by the helpers below; the group
    ''' labels must stay equal to the comparer's own copies, or sorting and classing disagree.
    ''' </summary>
    Friend EditableTablePanelSuffix As String = " editable table panel"
    Friend RecordPanelsLabel As String = "Record panels"
    Friend EditableRecordPanelSuffix As String = " editable record panel"
    Friend TablePanelSuffix As String = " table panel"
    Friend TablePanelsLabel As String = "Table panels"
    Friend TablePanelsNode As System.Windows.Forms.TreeNode
    Friend RecordPanelsNode As System.Windows.Forms.TreeNode
    Friend EditablePanelsNode As System.Windows.Forms.TreeNode
    Friend EditableRecordPanelsLabel As String = "Editable record panels"
    Friend EditableTablePanelsLabel As String = "Editable table panels"
    Friend EditableTablesNode As System.Windows.Forms.TreeNode
    Friend EditableRecordsNode As System.Windows.Forms.TreeNode
    Friend TableNode As System.Windows.Forms.TreeNode
    Friend PanelIndexMap As System.Collections.Hashtable
    Friend RecordNode As System.Windows.Forms.TreeNode
    Friend PanelList As System.Collections.ArrayList = New System.Collections.ArrayList
    Friend RecordPanelSuffix As String = " record panel"
    ''' <summary>
    ''' Its values are node texts, so a renamed node must also be renamed here.
    ''' </summary>
    Friend PanelNameMap As System.Collections.Hashtable
    ''' <summary>
    ''' This table and NodeDataMap are keyed by node text, so a rename has to move each entry to the
    ''' new key.
    ''' </summary>
    Friend NodeTagMap As System.Collections.Hashtable
    Friend NodeDataMap As System.Collections.Hashtable
    Friend PendingNodes As System.Collections.ArrayList
    Friend WithEvents InfoTip1Control As InfoIconControl
    Friend ColumnMap As System.Collections.Hashtable
    Friend WithEvents RemoveButton As System.Windows.Forms.Button
    Friend WithEvents LeftTreeView As GalvaVik.CSharpUtilities.CustomControls.MultiSelectTreeView
    Friend SelectedEntries As System.Collections.ArrayList
    Friend IsModified As Boolean = False
    Friend RemovedItems As System.Collections.ArrayList
    Friend WithEvents EnableStepCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents EnableStepsPanel As System.Windows.Forms.Panel
    Friend WithEvents MoveUpButton As System.Windows.Forms.Button
    Friend WithEvents MoveDownButton As System.Windows.Forms.Button
    Friend WithEvents MoveTopButton As System.Windows.Forms.Button
    Friend PanelLabelMap As System.Collections.Hashtable
    Friend WithEvents MoveBottomButton As System.Windows.Forms.Button
    Friend WithEvents SelectedTablesLabel As System.Windows.Forms.Label
    Friend WithEvents AddButton As System.Windows.Forms.Button
    Friend WithEvents RightListBox As System.Windows.Forms.ListBox
    Friend WithEvents MoveButtonsToolTip As InfoIconControl
    Friend WithEvents HeaderLabel As System.Windows.Forms.Label

    Friend Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

#End Region

#Region "    Properties    "
    Friend Property StepDescription() As String
        Get
            Return lblStepDescription.Text
        End Get
        Set(ByVal Value As String)
            lblStepDescription.Text = Value
        End Set
    End Property
    ''' <summary>
    ''' The designer container is released only on an explicit Dispose; the base class then finishes
    ''' in both cases.
    ''' </summary>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

#Region "  Shared  "

    ''' <summary>
    ''' Sorts any node whose text is a group label after every other node; other nodes compare by
    ''' text, and group nodes follow the order table, record, editable table, editable record.
    ''' </summary>
    Friend Class PanelNodeComparer
        Implements IComparer
        Friend ComparerEditableTableLabel As String = "Editable table panels"
        Friend ComparerEditableRecordLabel As String = "Editable record panels"
        Friend ComparerTableLabel As String = "Table panels"
        Friend ComparerRecordLabel As String = "Record panels"

#Region "Sorts the tree view"

        Friend Overloads Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
          Implements IComparer.Compare

            Dim s1 As String
            Dim s2 As String

            s1 = CType(x, TreeNode).Text
            s2 = CType(y, TreeNode).Text

            If s1 = ComparerEditableTableLabel OrElse _
               s1 = ComparerEditableRecordLabel OrElse _
               s1 = ComparerTableLabel OrElse _
               s1 = ComparerRecordLabel Then

                If s2 = ComparerEditableTableLabel OrElse _
                   s2 = ComparerEditableRecordLabel OrElse _
                   s2 = ComparerTableLabel OrElse _
                   s2 = ComparerRecordLabel Then

                    ' Each label becomes its rank digit, and both strings get the same ToString
                    ' wrapping around the text, so the digit decides; for example Table panels
                    ' turns into 1 and Editable record panels into 4, so Table panels sorts first.
                    s1 = x.ToString().Replace(ComparerEditableTableLabel, "3").Replace(ComparerEditableRecordLabel, "4").Replace(ComparerTableLabel, "1").Replace(ComparerRecordLabel, "2")
                    s2 = y.ToString().Replace(ComparerEditableTableLabel, "3").Replace(ComparerEditableRecordLabel, "4").Replace(ComparerTableLabel, "1").Replace(ComparerRecordLabel, "2")
                    Compare = String.Compare(s1, s2)

                Else

                    ' A group label against a plain node returns 1, and the mirrored case returns
                    ' -1, so group nodes always sort after plain ones.
                    Compare = 1

                End If

            Else

                If s2 = ComparerEditableTableLabel OrElse _
                   s2 = ComparerEditableRecordLabel OrElse _
                   s2 = ComparerTableLabel OrElse _
                   s2 = ComparerRecordLabel Then

                    Compare = -1

                Else

                    ' String.Compare without options uses the current culture, not ordinal order.
                    Compare = String.Compare(s1, s2)

                End If

            End If

        End Function

#End Region

    End Class

#End Region

#End Region

#Region "Event Handlers"

    Private Sub RightListBox_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RightListBox.SelectedValueChanged

        UpdateStepCompletion()

    End Sub

    ''' <summary>
    ''' The step is complete once the right list holds an item, or when the step is switched off;
    ''' Remove needs a selected item.
    ''' </summary>
    Private Sub UpdateStepCompletion()
        ' For example, an empty list with the checkbox ticked gives False; unticking the checkbox
        ' makes the step complete even while the list is empty.
        Dim complete As Boolean = RightListBox.Items.Count > 0 OrElse Not EnableStepCheckBox.Checked
        CanGoNext = complete
        CanFinish = complete
        RemoveButton.Enabled = RightListBox.SelectedItems.Count > 0
        ' NextEnabled is set only when a wizard is attached; CanGoNext and CanFinish are set in
        ' every case.
        If Wizard IsNot Nothing Then
            Wizard.NextEnabled = complete
        End If
    End Sub

    ''' <summary>
    ''' Tests reference identity with Is, not Equals, so an equal but separate instance is not
    ''' found.
    ''' </summary>
    Private Function ObjectInArray(ByVal ListOfObjects As ArrayList, ByVal Obj As Object) As Boolean

        For Each item As Object In ListOfObjects
            If Obj Is item Then Return True
        Next

        Return False

    End Function

    ''' <summary>
    ''' Returns True for any text that is not one of the four group labels, so despite its name it
    ''' matches plain parents.
    ''' </summary>
    Private Function IsSecondaryNodeType(ByVal NodeText As String) As Boolean

        If NodeText <> EditableRecordPanelsLabel AndAlso _
           NodeText <> EditableTablePanelsLabel AndAlso _
           NodeText <> RecordPanelsLabel AndAlso _
           NodeText <> TablePanelsLabel Then

            Return True

        Else

            Return False

        End If

    End Function

    ''' <summary>
    ''' True when the text ends with any of the four suffixes; a text ending in an editable suffix
    ''' also ends in the plain one, and the result is the same.
    ''' </summary>
    Private Function IsSecondaryNode(ByVal NodeText As String) As Boolean

        If NodeText.EndsWith(EditableRecordPanelSuffix) = False AndAlso _
           NodeText.EndsWith(EditableTablePanelSuffix) = False AndAlso _
           NodeText.EndsWith(RecordPanelSuffix) = False AndAlso _
           NodeText.EndsWith(TablePanelSuffix) = False Then

            Return False

        Else

            Return True

        End If

    End Function

    ''' <summary>
    ''' True only for a node whose parent's text is one of the four group labels; a root node gives
    ''' False.
    ''' </summary>
    Private Function NodeIsSecondaryType(ByVal node As TreeNode) As Boolean

        If IsNothing(node.Parent) Then Return False

        If IsSecondaryNodeType(node.Parent.Text) Then Return False

        Return True

    End Function

    ''' <summary>
    ''' Uses the inverse parent test: for any non-root node exactly one of this function and
    ''' NodeIsSecondaryType returns True, and both return False for roots.
    ''' </summary>
    Private Function IsPrimaryNode(ByVal Node As TreeNode) As Boolean

        If IsNothing(Node.Parent) Then Return False

        If IsSecondaryNodeType(Node.Parent.Text) Then Return True

        Return False

    End Function

    ''' <summary>
    ''' Applies the same suffix test as IsSecondaryNode, but to a web ListItem's Text.
    ''' </summary>
    Private Function IsListItemChildNodeType(ByVal item As System.Web.UI.WebControls.ListItem) As Boolean

        If item.Text.EndsWith(EditableRecordPanelSuffix) = False AndAlso _
           item.Text.EndsWith(EditableTablePanelSuffix) = False AndAlso _
           item.Text.EndsWith(RecordPanelSuffix) = False AndAlso _
           item.Text.EndsWith(TablePanelSuffix) = False Then

            Return False

        Else

            Return True

        End If

    End Function

    ''' <summary>
    ''' Keeps the children sorted: the new node goes in before the first sibling whose text compares
    ''' greater, so adding B to A, C puts it at index 1; equal texts go after existing ones.
    ''' </summary>
    Private Function AddChildTreeNode(ByVal ParentNode As TreeNode, ByVal Text As String) As TreeNode

        Dim ChildNode As TreeNode
        ChildNode = New TreeNode(Text)
        ' The child inherits its parent's Tag.
        ChildNode.Tag = ParentNode.Tag

        For Each ChildNode1 As TreeNode In ParentNode.Nodes
            If String.Compare(ChildNode1.Text, Text) > 0 Then
                ParentNode.Nodes.Insert(ChildNode1.Index, ChildNode)
                Return ChildNode
            End If
        Next

        ParentNode.Nodes.Add(ChildNode)

        Return ChildNode

    End Function

    ''' <summary>
    ''' Returns what SplitThreeParts leaves in its last argument for the item's value; the table and
    ''' alias parts are discarded.
    ''' </summary>
    Private Function CommandNodeText(ByVal item As System.Web.UI.WebControls.ListItem) As String

        Dim strTable As String
        Dim strCommand As String
        Dim strAlias As String

        SplitThreeParts(item.Value, strTable, strAlias, strCommand)

        Return strCommand

    End Function

    Private Sub InspectTable(ByVal table As InternalNamedTable)

        If Not (table Is Nothing) Then
            Dim dialog As PanelWizardDialog = PanelWizardDialog.Instance
            Return
        End If

    End Sub

    ''' <summary>
    ''' Runs two passes over the direct children of node. Each pass first lists the nodes that
    ''' collide with a sibling, then renames every unlisted node to a shorter text and moves its map
    ''' entries to match. Listed nodes stay in the tree with their text unchanged.
    ''' </summary>
    Private Sub RemoveDuplicateNodes(ByVal node As TreeNode)

        If node.Nodes.Count = 0 Then Return

        Dim DeleteList As New ArrayList
        Dim LowerBoundIndexValue As Integer = 0
        Dim NewNode2 As TreeNode
        Dim InnerNode2 As TreeNode

        Dim StrippedOuterNodeText As String
        Dim StrippedInnerNodeText As String

        ' Pass one treats a ", child)" text and a ", parent)" text as equal when they match up to
        ' those tags; two texts with the same tag are compared whole.
        For OuterIndex2 As Integer = LowerBoundIndexValue To node.Nodes.Count - 1
            For InnerIndex2 As Integer = LowerBoundIndexValue To node.Nodes.Count - 1
                'Store the stripped version of the node text in order to properly compare the nodes
                StrippedOuterNodeText = node.Nodes(OuterIndex2).Text
                StrippedInnerNodeText = node.Nodes(InnerIndex2).Text

                If StrippedOuterNodeText.Contains(", child)") AndAlso StrippedInnerNodeText.Contains(", parent)") Then
                    StrippedOuterNodeText = StrippedOuterNodeText.Substring(0, StrippedOuterNodeText.IndexOf(", child)"))
                    StrippedInnerNodeText = StrippedInnerNodeText.Substring(0, StrippedInnerNodeText.IndexOf(", parent)"))
                End If

                If StrippedOuterNodeText.Contains(", parent)") AndAlso StrippedInnerNodeText.Contains(", child)") Then
                    StrippedOuterNodeText = StrippedOuterNodeText.Substring(0, StrippedOuterNodeText.IndexOf(", parent)"))
                    StrippedInnerNodeText = StrippedInnerNodeText.Substring(0, StrippedInnerNodeText.IndexOf(", child)"))
                End If

                ' Only the outer node is listed, and the inner loop stops; the mirrored pair lists
                ' the other node when it becomes outer, so both twins end up listed. For example,
                ' Orders (Table, child) and Orders (Table, parent) are both kept as they are.
                If OuterIndex2 <> InnerIndex2 AndAlso StrippedOuterNodeText = StrippedInnerNodeText Then
                    DeleteList.Add(node.Nodes(OuterIndex2))
                    Exit For
                End If
            Next
        Next

        ' A node counts as listed when its text equals any listed text, so an unlisted node that
        ' shares a listed text is skipped as well.
        For Each NewNode2 In node.Nodes
            Dim DelRcd2 As Boolean = False

            For Each InnerNode2 In DeleteList
                If NewNode2.Text = InnerNode2.Text Then
                    DelRcd2 = True
                End If
            Next

            If DelRcd2 = False Then

                ' For example, Items (Table, child) with no twin becomes Items (Table).
                Dim name As String = NewNode2.Text.Replace(", parent)", ")").Replace(", child)", ")") 'Get rid of the new suffix appended to the tree view item label

                If NodeDataMap.ContainsKey(NewNode2.Text) Then
                    Dim PanelChecked As Object = NodeDataMap.Item(NewNode2.Text)
                    NodeDataMap.Remove(NewNode2.Text)
                    ' Hashtable.Add rejects an existing key, so the new name must not already be a
                    ' key in this table.
                    NodeDataMap.Add(name, PanelChecked)
                End If

                If NodeTagMap.ContainsKey(NewNode2.Text) Then
                    Dim PanelChecked As Object = NodeTagMap.Item(NewNode2.Text)
                    NodeTagMap.Remove(NewNode2.Text)
                    NodeTagMap.Add(name, PanelChecked)
                End If

                If PanelNameMap.ContainsValue(NewNode2.Text) Then
                    ' A new table is built because a Hashtable cannot change while it is being
                    ' enumerated; every value equal to the old text is replaced, then the field
                    ' points at the copy.
                    Dim RecordConfigs2 As New Hashtable

                    For Each ali As DictionaryEntry In PanelNameMap
                        If ali.Value.ToString() <> NewNode2.Text Then
                            RecordConfigs2.Add(ali.Key, ali.Value)
                        Else
                            RecordConfigs2.Add(ali.Key, name)
                        End If
                    Next

                    PanelNameMap = RecordConfigs2
                End If
                ' The rename comes last because the map lookups above still need the old text.
                NewNode2.Text = name
            End If
        Next

        'Obtain the list of duplicate nodes by removing "(Table)" and "(View)"
        DeleteList.Clear()

        ' Pass two compares texts only up to " (", so Orders (Table) and Orders (View) both reduce
        ' to Orders and are both listed.
        For OuterIndex2 As Integer = LowerBoundIndexValue To node.Nodes.Count - 1
            For InnerIndex2 As Integer = LowerBoundIndexValue To node.Nodes.Count - 1
                'Store the stripped version of the node text in order to properly compare the nodes
                StrippedOuterNodeText = node.Nodes(OuterIndex2).Text
                StrippedInnerNodeText = node.Nodes(InnerIndex2).Text

                ' Every child text must contain " (" at this point, because its index is passed
                ' straight to Substring.
                StrippedOuterNodeText = StrippedOuterNodeText.Substring(0, StrippedOuterNodeText.IndexOf(" ("))
                StrippedInnerNodeText = StrippedInnerNodeText.Substring(0, StrippedInnerNodeText.IndexOf(" ("))

                If OuterIndex2 <> InnerIndex2 AndAlso StrippedOuterNodeText = StrippedInnerNodeText Then
                    DeleteList.Add(node.Nodes(OuterIndex2))
                    Exit For
                End If
            Next
        Next

        For Each NewNode2 In node.Nodes
            Dim DelRcd2 As Boolean = False

            For Each InnerNode2 In DeleteList
                If NewNode2.Text = InnerNode2.Text Then
                    DelRcd2 = True
                End If
            Next

            If Not DelRcd2 Then

                ' For example, Items (Table) becomes Items, and the maps are rekeyed to Items.
                Dim name As String = NewNode2.Text.Substring(0, NewNode2.Text.IndexOf(" ("))

                If NodeDataMap.ContainsKey(NewNode2.Text) Then
                    Dim PanelChecked As Object = NodeDataMap.Item(NewNode2.Text)
                    NodeDataMap.Remove(NewNode2.Text)
                    NodeDataMap.Add(name, PanelChecked)
                End If

                If NodeTagMap.ContainsKey(NewNode2.Text) Then
                    Dim PanelChecked As Object = NodeTagMap.Item(NewNode2.Text)
                    NodeTagMap.Remove(NewNode2.Text)
                    NodeTagMap.Add(name, PanelChecked)
                End If

                If PanelNameMap.ContainsValue(NewNode2.Text) Then
                    Dim RecordConfigs2 As New Hashtable

                    For Each ali As DictionaryEntry In PanelNameMap
                        If ali.Value.ToString() <> NewNode2.Text Then
                            RecordConfigs2.Add(ali.Key, ali.Value)
                        Else
                            RecordConfigs2.Add(ali.Key, name)
                        End If
                    Next

                    PanelNameMap = RecordConfigs2
                End If
                NewNode2.Text = name
            End If
        Next

    End Sub

#End Region


    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.InfoTip1Control = New InfoIconControl()
        Me.RemoveButton = New System.Windows.Forms.Button()
        Me.LeftTreeView = New GalvaVik.CSharpUtilities.CustomControls.MultiSelectTreeView()
        Me.EnableStepCheckBox = New System.Windows.Forms.CheckBox()
        Me.EnableStepsPanel = New System.Windows.Forms.Panel()
        Me.MoveUpButton = New System.Windows.Forms.Button()
        Me.MoveDownButton = New System.Windows.Forms.Button()
        Me.MoveTopButton = New System.Windows.Forms.Button()
        Me.MoveBottomButton = New System.Windows.Forms.Button()
        Me.SelectedTablesLabel = New System.Windows.Forms.Label()
        Me.AddButton = New System.Windows.Forms.Button()
        Me.RightListBox = New System.Windows.Forms.ListBox()
        Me.MoveButtonsToolTip = New InfoIconControl()
        Me.HeaderLabel = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'InfoTip1Control
        '
        Me.InfoTip1Control.Name = "InfoTip1Control"
        Me.InfoTip1Control.Location = New System.Drawing.Point(8, 8)
        Me.InfoTip1Control.Size = New System.Drawing.Size(16, 16)
        Me.InfoTip1Control.TabIndex = 0
        Me.Controls.Add(Me.InfoTip1Control)
        '
        'RemoveButton
        '
        Me.RemoveButton.Name = "RemoveButton"
        Me.RemoveButton.Location = New System.Drawing.Point(8, 30)
        Me.RemoveButton.Size = New System.Drawing.Size(90, 24)
        Me.RemoveButton.TabIndex = 1
        Me.RemoveButton.Text = "Remove"
        Me.Controls.Add(Me.RemoveButton)
        '
        'LeftTreeView
        '
        Me.LeftTreeView.Name = "LeftTreeView"
        Me.LeftTreeView.Location = New System.Drawing.Point(8, 60)
        Me.LeftTreeView.Size = New System.Drawing.Size(320, 96)
        Me.LeftTreeView.TabIndex = 2
        Me.Controls.Add(Me.LeftTreeView)
        '
        'EnableStepCheckBox
        '
        Me.EnableStepCheckBox.Name = "EnableStepCheckBox"
        Me.EnableStepCheckBox.Location = New System.Drawing.Point(8, 162)
        Me.EnableStepCheckBox.Size = New System.Drawing.Size(320, 20)
        Me.EnableStepCheckBox.TabIndex = 3
        Me.EnableStepCheckBox.Text = "Enable Step"
        Me.Controls.Add(Me.EnableStepCheckBox)
        '
        'EnableStepsPanel
        '
        Me.EnableStepsPanel.Name = "EnableStepsPanel"
        Me.EnableStepsPanel.Location = New System.Drawing.Point(8, 188)
        Me.EnableStepsPanel.Size = New System.Drawing.Size(320, 96)
        Me.EnableStepsPanel.TabIndex = 4
        Me.Controls.Add(Me.EnableStepsPanel)
        '
        'MoveUpButton
        '
        Me.MoveUpButton.Name = "MoveUpButton"
        Me.MoveUpButton.Location = New System.Drawing.Point(8, 290)
        Me.MoveUpButton.Size = New System.Drawing.Size(90, 24)
        Me.MoveUpButton.TabIndex = 5
        Me.MoveUpButton.Text = "Move Up"
        Me.Controls.Add(Me.MoveUpButton)
        '
        'MoveDownButton
        '
        Me.MoveDownButton.Name = "MoveDownButton"
        Me.MoveDownButton.Location = New System.Drawing.Point(8, 320)
        Me.MoveDownButton.Size = New System.Drawing.Size(90, 24)
        Me.MoveDownButton.TabIndex = 6
        Me.MoveDownButton.Text = "Move Down"
        Me.Controls.Add(Me.MoveDownButton)
        '
        'MoveTopButton
        '
        Me.MoveTopButton.Name = "MoveTopButton"
        Me.MoveTopButton.Location = New System.Drawing.Point(8, 350)
        Me.MoveTopButton.Size = New System.Drawing.Size(90, 24)
        Me.MoveTopButton.TabIndex = 7
        Me.MoveTopButton.Text = "Move Top"
        Me.Controls.Add(Me.MoveTopButton)
        '
        'MoveBottomButton
        '
        Me.MoveBottomButton.Name = "MoveBottomButton"
        Me.MoveBottomButton.Location = New System.Drawing.Point(8, 380)
        Me.MoveBottomButton.Size = New System.Drawing.Size(90, 24)
        Me.MoveBottomButton.TabIndex = 8
        Me.MoveBottomButton.Text = "Move Bottom"
        Me.Controls.Add(Me.MoveBottomButton)
        '
        'SelectedTablesLabel
        '
        Me.SelectedTablesLabel.Name = "SelectedTablesLabel"
        Me.SelectedTablesLabel.Location = New System.Drawing.Point(8, 410)
        Me.SelectedTablesLabel.Size = New System.Drawing.Size(320, 20)
        Me.SelectedTablesLabel.TabIndex = 9
        Me.SelectedTablesLabel.Text = "Selected Tables"
        Me.Controls.Add(Me.SelectedTablesLabel)
        '
        'AddButton
        '
        Me.AddButton.Name = "AddButton"
        Me.AddButton.Location = New System.Drawing.Point(8, 436)
        Me.AddButton.Size = New System.Drawing.Size(90, 24)
        Me.AddButton.TabIndex = 10
        Me.AddButton.Text = "Add"
        Me.Controls.Add(Me.AddButton)
        '
        'RightListBox
        '
        Me.RightListBox.Name = "RightListBox"
        Me.RightListBox.Location = New System.Drawing.Point(8, 466)
        Me.RightListBox.Size = New System.Drawing.Size(320, 96)
        Me.RightListBox.TabIndex = 11
        Me.Controls.Add(Me.RightListBox)
        '
        'MoveButtonsToolTip
        '
        Me.MoveButtonsToolTip.Name = "MoveButtonsToolTip"
        Me.MoveButtonsToolTip.Location = New System.Drawing.Point(8, 568)
        Me.MoveButtonsToolTip.Size = New System.Drawing.Size(16, 16)
        Me.MoveButtonsToolTip.TabIndex = 12
        Me.Controls.Add(Me.MoveButtonsToolTip)
        '
        'HeaderLabel
        '
        Me.HeaderLabel.Name = "HeaderLabel"
        Me.HeaderLabel.Location = New System.Drawing.Point(8, 590)
        Me.HeaderLabel.Size = New System.Drawing.Size(320, 20)
        Me.HeaderLabel.TabIndex = 13
        Me.HeaderLabel.Text = "Header"
        Me.Controls.Add(Me.HeaderLabel)
        '
        'PanelSelectionEditor
        '
        Me.AutoScroll = True
        Me.Size = New System.Drawing.Size(480, 624)
        Me.Name = "PanelSelectionEditor"
        Me.ResumeLayout(False)
    End Sub
End Class

End Namespace
