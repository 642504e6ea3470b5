Namespace DesignerUI
Partial Friend Class DatabaseTypeForm
    Inherits System.Windows.Forms.Form

    Friend Components As System.ComponentModel.IContainer

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Components IsNot Nothing Then
            Components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend Shadows WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents MicrosoftAccessRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents SqlServerRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents ServerTypeGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents MySqlRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents OracleRadioButton As System.Windows.Forms.RadioButton
End Class
End Namespace
