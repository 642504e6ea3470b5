Namespace DesignerUI

	Partial Class DatabaseServerStep
		Inherits WizardStep

		Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
			If disposing AndAlso _components IsNot Nothing Then
				_components.Dispose()
			End If
			MyBase.Dispose(disposing)
		End Sub

		Friend _components As System.ComponentModel.IContainer
		Friend WithEvents _descriptionTip As InfoIconControl
		Friend WithEvents _bulbPicture As System.Windows.Forms.PictureBox
		Friend WithEvents _serverSelection As DatabaseServerSelection

	End Class

End Namespace
