Namespace ThirdParty

    ''' <summary>
    ''' The one build manager of the designer: build_in_progress is set while a build runs, so that
    ''' the parts that must not run alongside a build can ask.
    ''' </summary>
    Friend NotInheritable Class BuildManager

        Private Shared ReadOnly _instance As New BuildManager()

        Friend build_in_progress As Boolean

        Private Sub New()
        End Sub

        Friend Shared ReadOnly Property Instance() As BuildManager
            Get
                Return _instance
            End Get
        End Property

    End Class

End Namespace
