' Lists the source panel's columns, each with a grand total and a page total, so the user can drag
' either kind of total onto the page layout grid. SetSource stores the panel and rebuilds the tree
' through RefreshTree, which tags every draggable node with a TotalsDragItem. The ItemDrag
' handler, attached in the constructor, reads that tag back, parses its GEN tag prototype and
' starts a copy drag with the resulting tags.
Namespace DesignerUI

    Partial Class FieldTreePage

        ''' <summary>
        ''' Holds the panel whose ControlItems fill the tree. It is Nothing until SetSource is
        ''' called, and the tree stays empty while it is.
        ''' </summary>
        Friend SourceValue As PageDesignerPanel
        Friend Const GrandTotalText As String = "Grand total"
        Friend Const PageTotalText As String = "Page total"
        Friend Const GrandTotalLabelName As String = "GrandTotalLabel"
        Friend Const PageTotalLabelName As String = "PageTotalLabel"

        Friend Sub New()
            MyBase.New()

            InitializeComponent()

            ' The handler is attached here by AddHandler, after InitializeComponent has created
            ' the tree control.
            AddHandler FieldTreeControl.ItemDrag, AddressOf FieldTreeControl_ItemDrag
        End Sub

        Friend ReadOnly Property Source() As PageDesignerPanel
            Get
                Return SourceValue
            End Get
        End Property

        ''' <summary>
        ''' The tree is rebuilt on every call, so passing the same panel again picks up columns
        ''' added to it since.
        ''' </summary>
        Friend Sub SetSource(ByVal panel As PageDesignerPanel)
            SourceValue = panel
            RefreshTree()
        End Sub

        Private Sub HandleTreeNode(ByVal node As TreeNode)
        End Sub

        ''' <summary>
        ''' The "Grand total" and "Page total" captions first, then one node per column of the
        ''' source panel with its grand total and page total statistics below it. Without a panel
        ''' the tree stays empty.
        ''' </summary>
        Private Sub RefreshTree()
            ' EndUpdate sits in the Finally block, so the early Return for a missing panel still
            ' ends the update and the tree repaints.
            FieldTreeControl.BeginUpdate()
            Try
                FieldTreeControl.Nodes.Clear()
                If SourceValue Is Nothing OrElse SourceValue.ControlItems Is Nothing Then Return

                AddItemNode(FieldTreeControl.Nodes, GrandTotalText, New TotalsDragItem(GrandTotalText, GrandTotalLabelName, Nothing, Nothing, Nothing, True))
                AddItemNode(FieldTreeControl.Nodes, PageTotalText, New TotalsDragItem(PageTotalText, PageTotalLabelName, Nothing, Nothing, Nothing, True))

                ' Example: a column shown as "Amount" adds an "Amount" node with two children,
                ' "Grand total" and "Page total". Each child is tagged with the column's field
                ' name and a ColumnInfo built from its field, display and alias names.
                For Each column As GalvaVik.Designer.InternalNamedTable In SourceValue.ControlItems
                    Dim table As New GalvaVik.Designer.ColumnInfo()
                    table.ColumnName = column.FieldName
                    table.DisplayName = column.DisplayName
                    table.[Alias] = column.TableAliasName

                    ' The column node itself gets no Tag, so dragging it starts no drag.
                    Dim columnNode As TreeNode = FieldTreeControl.Nodes.Add(column.DisplayName)
                    AddItemNode(columnNode.Nodes, GrandTotalText, New TotalsDragItem(column.DisplayName, column.FieldName, GrandTotalText, column.FieldName, table, True))
                    AddItemNode(columnNode.Nodes, PageTotalText, New TotalsDragItem(column.DisplayName, column.FieldName, PageTotalText, column.FieldName, table, True))
                Next
            Finally
                FieldTreeControl.EndUpdate()
            End Try
        End Sub

        Private Shared Sub AddItemNode(ByVal nodes As TreeNodeCollection, ByVal text As String, ByVal item As TotalsDragItem)
            Dim node As TreeNode = nodes.Add(text)
            node.Tag = item
        End Sub

        ''' <summary>
        ''' Drags the GEN tags of a total's prototype, in the form the page layout grid takes; nodes
        ''' without a total drag nothing.
        ''' </summary>
        Private Sub FieldTreeControl_ItemDrag(ByVal sender As Object, ByVal e As ItemDragEventArgs)
            ' Only tagged nodes carry an IDragNDropObject; for the untagged column nodes the
            ' TryCast gives Nothing and the method returns.
            Dim item As IDragNDropObject = TryCast(CType(e.Item, TreeNode).Tag, IDragNDropObject)
            If item Is Nothing Then Return
            Dim reader As New Global.Parser.ASPXParser()
            reader.Parse(item.GetGenTagPrototype)
            Dim tags As Global.Parser.Tag() = CType(reader.GenAndAspInCurrentDomLevel.ToArray(GetType(Global.Parser.Tag)), Global.Parser.Tag())
            ' The data is an array of parser Tag objects taken from the current DOM level, so a
            ' drop target has to accept that type.
            FieldTreeControl.DoDragDrop(tags, DragDropEffects.Copy)
        End Sub

        ''' <summary>
        ''' Switching AutoScroll off and on again makes the page recompute its scroll range for the
        ''' new size.
        ''' </summary>
        Private Sub RefreshAutoScroll(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize
            Me.AutoScroll = False
            Me.AutoScroll = True
        End Sub

    End Class

End Namespace
