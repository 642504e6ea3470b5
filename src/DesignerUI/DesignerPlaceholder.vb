' Declares an empty class with no members or behavior.
Namespace DesignerUI

	Friend Class DesignerPlaceholder
	End Class

End Namespace
