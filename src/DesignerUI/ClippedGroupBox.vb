Namespace DesignerUI

    ''' <summary>
    ''' A group heading: LineText in the control's font, followed by a horizontal rule that runs to
    ''' the right edge. The text is clipped to the control's width.
    ''' </summary>
    Friend Class ClippedGroupBox
        Inherits System.Windows.Forms.Control

        ''' <summary>
        ''' Never Nothing: it starts as "" and the setter turns Nothing into "", so OnPaint reads
        ''' Length without a null check.
        ''' </summary>
        Private _lineText As String = ""

        Friend Sub New()
            ' Double-buffered user painting avoids flicker, ResizeRedraw repaints the rule out to
            ' the new right edge, and SupportsTransparentBackColor permits the Transparent
            ' BackColor set next.
            Me.SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.SupportsTransparentBackColor, True)
            Me.BackColor = Color.Transparent
            Me.TabStop = False
        End Sub

        Friend Property LineText() As String
            Get
                Return _lineText
            End Get
            Set(ByVal value As String)
                _lineText = If(value, "")
                ' Text and font both move where the rule starts, so each change forces a repaint.
                Me.Invalidate()
            End Set
        End Property

        Protected Overrides Sub OnFontChanged(ByVal e As System.EventArgs)
            MyBase.OnFontChanged(e)
            Me.Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
            MyBase.OnPaint(e)
            Dim textWidth As Integer = 0
            If _lineText.Length > 0 Then
                Dim flags As TextFormatFlags = TextFormatFlags.Left Or TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis Or TextFormatFlags.SingleLine
                TextRenderer.DrawText(e.Graphics, _lineText, Me.Font, Me.ClientRectangle, Me.ForeColor, flags)
                ' Measured with the same flags it is drawn with, plus a 2-pixel gap; text 80
                ' pixels wide starts the rule at x = 82.
                textWidth = TextRenderer.MeasureText(e.Graphics, _lineText, Me.Font, Me.ClientSize, flags).Width + 2
            End If
            ' Text as wide as the control leaves no room for a rule. Otherwise, at height 20, y =
            ' 10 gets a dark line and y = 11 a light one, giving an etched look.
            If textWidth < Me.Width Then
                Dim y As Integer = Me.Height \ 2
                e.Graphics.DrawLine(SystemPens.ControlDark, textWidth, y, Me.Width - 1, y)
                e.Graphics.DrawLine(SystemPens.ControlLightLight, textWidth, y + 1, Me.Width - 1, y + 1)
            End If
        End Sub

    End Class

End Namespace
