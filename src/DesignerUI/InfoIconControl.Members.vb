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

    ''' <summary>The tool tip's delay before it first shows, in milliseconds.</summary>
    Friend Property InitialDelay() As Integer
        Get
            Return ToolTipComponentField.InitialDelay
        End Get
        Set(ByVal value As Integer)
            ToolTipComponentField.InitialDelay = value
        End Set
    End Property

    ''' <summary>The tool tip's delay before it shows again, in milliseconds.</summary>
    Friend Property ReshowDelay() As Integer
        Get
            Return ToolTipComponentField.ReshowDelay
        End Get
        Set(ByVal value As Integer)
            ToolTipComponentField.ReshowDelay = value
        End Set
    End Property

    ''' <summary>Whether the tool tip drops ampersands from its text.</summary>
    Friend Property StripAmpersands() As Boolean
        Get
            Return ToolTipComponentField.StripAmpersands
        End Get
        Set(ByVal value As Boolean)
            ToolTipComponentField.StripAmpersands = value
        End Set
    End Property

End Class
End Namespace
