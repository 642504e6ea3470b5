' Stand-in for ActiproSoftware.SyntaxEditor.Addons.DotNet.Dom (DotNetProjectResolver and
' TypeMemberDropDownList), written from the program's callers: the resolver is created and disposed
' (a Component), the drop-down list is a field of the page editor (a ComboBox).
Namespace ActiproSoftware.SyntaxEditor.Addons.DotNet.Dom

    Public Class DotNetProjectResolver
        Inherits System.ComponentModel.Component
    End Class

    Public Class TypeMemberDropDownList
        Inherits ComboBox
    End Class

End Namespace
