' Declares an empty, memberless Friend class in the DesignerUI namespace.
Namespace DesignerUI

    Friend Class PlaceholderType

    End Class

End Namespace
