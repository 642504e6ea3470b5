Namespace Designer

    ''' <summary>The property sheet of the option dialogs: a WinForms property grid.</summary>
    Friend Class PropertyGridControl
        Inherits System.Windows.Forms.PropertyGrid
    End Class

End Namespace

Namespace ThirdParty

    ''' <summary>Whether a build of the open application is running (set by the main form).</summary>
    Friend NotInheritable Class BuildManager

        Private Shared ReadOnly _instance As New BuildManager()

        Private Sub New()
        End Sub

        Friend Shared ReadOnly Property Instance() As BuildManager
            Get
                Return _instance
            End Get
        End Property

        Friend build_in_progress As Boolean

    End Class

End Namespace
