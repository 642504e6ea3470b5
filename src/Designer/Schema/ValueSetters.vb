Namespace Designer.Schema

    ''' <summary>
    ''' Each setter only limits which argument types may be passed. Every overload forwards
    ''' unchanged to ValueBase.Assign, which decides how the value is stored.
    ''' </summary>
    Friend Class RecordSetter
        Inherits ValueBase

        Friend Overloads Sub Assign(ByVal value As DesignerOptions)
            ' MyBase is needed here because an unqualified Assign(value) would resolve to this
            ' same overload and recurse without end.
            MyBase.Assign(value)
        End Sub

        Friend Overloads Sub Assign(ByVal value As Integer)
            ' The Integer overload lets callers pass a plain number instead of the typed object;
            ' the compiler binds to whichever ValueBase.Assign matches that argument.
            MyBase.Assign(value)
        End Sub
    End Class

    Friend Class TypeSetter
        Inherits ValueBase

        Friend Overloads Sub Assign(ByVal value As TableEntry)
            ' A MyBase call is non-virtual, so it reaches the ValueBase version even if a further
            ' subclass overrides Assign.
            MyBase.Assign(value)
        End Sub

        Friend Overloads Sub Assign(ByVal value As Integer)
            MyBase.Assign(value)
        End Sub
    End Class

    Friend Class ParameterSetter
        Inherits ValueBase

        Friend Overloads Sub Assign(ByVal value As ParamInfo)
            MyBase.Assign(value)
        End Sub

        Friend Overloads Sub Assign(ByVal value As Integer)
            MyBase.Assign(value)
        End Sub
    End Class

    Friend Class ItemSetter
        Inherits ValueBase

        Friend Overloads Sub Assign(ByVal value As ItemInfo)
            MyBase.Assign(value)
        End Sub

        Friend Overloads Sub Assign(ByVal value As Integer)
            ' Same Integer pass-through as in the other three setters.
            MyBase.Assign(value)
        End Sub
    End Class

End Namespace
