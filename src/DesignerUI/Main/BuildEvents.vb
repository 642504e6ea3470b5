Namespace DesignerUI.Main

''' <summary>
''' Raised by MainForm.RaiseBuildStartEventHandle when a build begins.
''' </summary>
Friend Delegate Sub BuildStartEventHandler()

''' <summary>
''' Raised by MainForm.RaiseBuildCompleteEventHandle when a build ends.
''' </summary>
Friend Delegate Sub BuildCompleteEventHandler(ByVal sender As Object, ByVal args As BuildCompleteEventArg)

''' <summary>
''' Carries the outcome of a build to the BuildComplete handlers.
''' </summary>
Friend Class BuildCompleteEventArg
    Inherits EventArgs

    Private ReadOnly _success As Boolean

    Friend Sub New(ByVal success As Boolean)
        _success = success
    End Sub

    Friend ReadOnly Property Success() As Boolean
        Get
            Return _success
        End Get
    End Property
End Class

End Namespace
