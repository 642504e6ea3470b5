''' <summary>
''' Carries a point and a text string; BrowserHostControl fills them with a drop position in its own
''' client coordinates and the dropped text. The constructor fixes the values, the read-only
''' properties return them, and Cancel comes from CancelEventArgs.
''' </summary>
Friend Class LocatedTextEventArgs
    Inherits System.ComponentModel.CancelEventArgs

    Friend XPosition As Integer
    Friend YPosition As Integer
    Friend TextValue As String

    Friend Sub New(ByVal xLoc As Integer, ByVal yLoc As Integer, ByVal droppedText As String)
        XPosition = xLoc
        YPosition = yLoc
        TextValue = droppedText
    End Sub

    Friend ReadOnly Property X() As Integer
        Get
            Return XPosition
        End Get
    End Property

    Friend ReadOnly Property Y() As Integer
        Get
            Return YPosition
        End Get
    End Property

    Friend ReadOnly Property Text() As String
        Get
            Return TextValue
        End Get
    End Property
End Class
