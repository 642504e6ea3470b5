Namespace DesignerUI
Partial Class InfoIconControl

    ''' <summary>The text the tool tip shows when the pointer rests on the icon.</summary>
    Friend Property InfoText() As String
        Get
            Return ToolTipComponentField.GetToolTip(InfoIconBoxField)
        End Get
        Set(ByVal value As String)
            ToolTipComponentField.SetToolTip(InfoIconBoxField, value)
        End Set
    End Property

End Class
End Namespace
