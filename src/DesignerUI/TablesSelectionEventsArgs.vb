Namespace DesignerUI
    ''' <summary>
    ''' Raised by the table selection control before tables are added to or removed from the
    ''' selection; setting Cancel stops the control from changing the selection itself.
    ''' </summary>
    Public Class TablesSelectionEventsArgs
        Inherits System.ComponentModel.CancelEventArgs

        Public Enum ChangeAction
            Add
            Remove
        End Enum

        Private _action As ChangeAction
        Private _tables As ArrayList

        Public Sub New(ByVal action As ChangeAction, ByVal tables As ArrayList)
            _action = action
            _tables = tables
        End Sub

        Public ReadOnly Property Action() As ChangeAction
            Get
                Return _action
            End Get
        End Property

        ''' <summary>The DatabaseTable items being added or removed.</summary>
        Public ReadOnly Property Tables() As ArrayList
            Get
                Return _tables
            End Get
        End Property
    End Class
End Namespace
