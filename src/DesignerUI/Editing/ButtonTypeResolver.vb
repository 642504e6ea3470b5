' Keeps a CompositorHelper and a QueryPanel in two fields and maps a button type name, ignoring
' case, to one of three fixed spellings.
Imports BaseClasses.Utils

Namespace DesignerUI.Editing

	Friend Class ButtonTypeResolver
		Friend Parent As CompositorHelper
		Friend Definition As QueryPanel

		''' <summary>
		''' Reads and writes the Parent field directly, so setting either one changes the other.
		''' </summary>
		Private Property HelperInstance() As CompositorHelper
			Get
				Return Parent
			End Get
			Set(ByVal value As CompositorHelper)
				Parent = value
			End Set
		End Property

		Private Property PanelInstance() As QueryPanel
			Get
				Return Definition
			End Get
			Set(ByVal value As QueryPanel)
				Definition = value
			End Set
		End Property

		Private Function ResolveButtonType(ByVal buttonType As String) As String
			' Both sides are upper-cased invariantly, so "imagebutton" returns "ImageButton".
			If StringUtils.InvariantUCase(buttonType).Equals(StringUtils.InvariantUCase("Button")) Then
				Return "Button"
			ElseIf StringUtils.InvariantUCase(buttonType).Equals(StringUtils.InvariantUCase("ImageButton")) Then
				Return "ImageButton"
			ElseIf StringUtils.InvariantUCase(buttonType).Equals(StringUtils.InvariantUCase("LinkButton")) Then
				Return "LinkButton"
			Else
				' Any other name, including an empty one, throws an ArgumentException.
				Throw New System.ArgumentException("The passed button type [" & buttonType & "] is not supported.")
			End If
		End Function

	End Class
End Namespace
