Namespace DesignerUI

    ''' <summary>
    ''' A small information icon: pointing at it shows InfoText in a tool tip. The three delays are
    ''' those of the tool tip.
    ''' </summary>
    Friend Class InfoTip
        Inherits System.Windows.Forms.Control

        ''' <summary>
        ''' The tool tip belongs to this control and is disposed with it in Dispose.
        ''' </summary>
        Private ReadOnly _toolTip As New System.Windows.Forms.ToolTip()
        ''' <summary>
        ''' Kept apart from the tool tip so that the getter can hand back the stored text.
        ''' </summary>
        Private _infoText As String = ""

        Friend Sub New()
            ' User painting with transparent back colour support lets OnPaint draw a round icon
            ' over whatever lies behind the control. Double buffering keeps the repaint from
            ' flickering.
            Me.SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.SupportsTransparentBackColor, True)
            Me.BackColor = Color.Transparent
            ' The default size is 16 by 16. OnPaint sizes the circle to the smaller side, so a
            ' control that is not square still draws a circle.
            Me.Size = New Size(16, 16)
            Me.TabStop = False
        End Sub

        Friend Property InfoText() As String
            Get
                Return _infoText
            End Get
            Set(ByVal value As String)
                ' Nothing is stored as "", so InfoText never returns Nothing.
                _infoText = If(value, "")
                _toolTip.SetToolTip(Me, _infoText)
            End Set
        End Property

        Friend Property AutomaticDelay() As Integer
            Get
                Return _toolTip.AutomaticDelay
            End Get
            Set(ByVal value As Integer)
                ' In WinForms, setting AutomaticDelay also resets AutoPopDelay, InitialDelay and
                ' ReshowDelay from it. Set it before the other delays, or it overwrites them.
                _toolTip.AutomaticDelay = value
            End Set
        End Property

        Friend Property AutoPopDelay() As Integer
            Get
                Return _toolTip.AutoPopDelay
            End Get
            Set(ByVal value As Integer)
                _toolTip.AutoPopDelay = value
            End Set
        End Property

        Friend Property InitialDelay() As Integer
            Get
                Return _toolTip.InitialDelay
            End Get
            Set(ByVal value As Integer)
                _toolTip.InitialDelay = value
            End Set
        End Property

        Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
            MyBase.OnPaint(e)
            ' One pixel is taken off so that the anti-aliased circle stays inside the client area.
            ' A 16 by 16 control gives a side of 15.
            Dim side As Integer = Math.Min(Me.Width, Me.Height) - 1
            ' When the side is 2 pixels or less, nothing beyond the base painting is drawn.
            If side <= 2 Then Return
            e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            Using fill As New SolidBrush(If(Me.Enabled, Color.SteelBlue, SystemColors.GrayText))
                e.Graphics.FillEllipse(fill, 0, 0, side, side)
            End Using
            ' The letter is 55% of the side in pixels but never below 6: a side of 15 gives 8.25.
            Using f As New Font(Me.Font.FontFamily, Math.Max(6.0F, side * 0.55F), FontStyle.Bold, GraphicsUnit.Pixel)
                Dim fmt As New StringFormat()
                ' Centring both ways in the circle's square puts the "i" in the middle of the
                ' circle.
                fmt.Alignment = StringAlignment.Center
                fmt.LineAlignment = StringAlignment.Center
                e.Graphics.DrawString("i", f, Brushes.White, New RectangleF(0, 0, side, side), fmt)
            End Using
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then _toolTip.Dispose()
            MyBase.Dispose(disposing)
        End Sub

    End Class

End Namespace
