Namespace DesignerUI
Partial Friend Class PageFinishStep

    ''' <summary>
    ''' InitializeComponent must run first so the check box and step settings exist.
    ''' </summary>
    Friend Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

End Class
End Namespace
