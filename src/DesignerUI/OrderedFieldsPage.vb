Namespace DesignerUI
Partial Friend Class OrderedFieldsPage

    Friend Sub New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Private Sub OrderedFieldSelectorPanel_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Calls OnNext on every Load, with no user action needed.
        OnNext()
    End Sub

    ''' <summary>Moves the focus on to the next control of the page (the field selector when nothing has it).</summary>
    Private Sub OnNext()
        Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
    End Sub

End Class
End Namespace
