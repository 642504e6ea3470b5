' Partial class whose refresh clears the query panel's controls before running the base refresh.
Namespace DesignerUI
    Partial Class QueryPanelTabBinder

        Friend Sub New()
            InitializeComponent()
        End Sub

        Friend Overrides Sub RefreshData()
            Me.QueryPanel1.ResetControls()
            MyBase.RefreshData()
        End Sub
    End Class

End Namespace
