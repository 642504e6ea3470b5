Namespace DesignerUI

    Partial Class FieldTreePage

        Friend SourceValue As PageDesignerPanel
        Friend Const GrandTotalText As String = "Grand total"
        Friend Const PageTotalText As String = "Page total"
        Friend Const GrandTotalLabelName As String = "GrandTotalLabel"
        Friend Const PageTotalLabelName As String = "PageTotalLabel"

        Friend Sub New()
            MyBase.New()

            InitializeComponent()

            AddHandler FieldTreeControl.ItemDrag, AddressOf FieldTreeControl_ItemDrag
        End Sub

        Friend ReadOnly Property Source() As PageDesignerPanel
            Get
                Return SourceValue
            End Get
        End Property

        ''' <summary>
        ''' Each call runs RefreshTree, even when the same panel is passed again.
        ''' </summary>
        Friend Sub SetSource(ByVal panel As PageDesignerPanel)
            SourceValue = panel
            RefreshTree()
        End Sub

        Private Sub HandleTreeNode(ByVal node As TreeNode)
        End Sub

        ''' <summary>
        ''' Switching AutoScroll off and on again makes the page recompute its scroll area for the
        ''' new size.
        ''' </summary>
        Private Sub RefreshAutoScroll(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize
            Me.AutoScroll = False
            Me.AutoScroll = True
        End Sub

    End Class

End Namespace
