Namespace DesignerUI

    ''' <summary>
    ''' Shows Image; pointing at it shows ImageDesc in a tool tip after ImageTimeDelay ms, for
    ''' DisplayTimeBefore ms, and again after DisplayTimeAfter ms when the pointer moves on to it
    ''' from another tip.
    ''' </summary>
    Friend Class ImageLabelControl
        Inherits System.Windows.Forms.PictureBox

        Private ReadOnly _toolTip As New System.Windows.Forms.ToolTip()
        Private _imageDesc As String = ""

        Friend Sub New()
            Me.SizeMode = PictureBoxSizeMode.CenterImage
            Me.TabStop = False
        End Sub

        Friend Property ImageDesc() As String
            Get
                Return _imageDesc
            End Get
            Set(ByVal value As String)
                _imageDesc = If(value, "")
                _toolTip.SetToolTip(Me, _imageDesc)
            End Set
        End Property

        Friend Property ImageTimeDelay() As Integer
            Get
                Return _toolTip.InitialDelay
            End Get
            Set(ByVal value As Integer)
                _toolTip.InitialDelay = value
            End Set
        End Property

        Friend Property DisplayTimeBefore() As Integer
            Get
                Return _toolTip.AutoPopDelay
            End Get
            Set(ByVal value As Integer)
                _toolTip.AutoPopDelay = value
            End Set
        End Property

        Friend Property DisplayTimeAfter() As Integer
            Get
                Return _toolTip.ReshowDelay
            End Get
            Set(ByVal value As Integer)
                _toolTip.ReshowDelay = value
            End Set
        End Property

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then _toolTip.Dispose()
            MyBase.Dispose(disposing)
        End Sub

    End Class

End Namespace
