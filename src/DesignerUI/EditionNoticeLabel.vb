Namespace DesignerUI

    ''' <summary>
    ''' The notice that a dialog's option needs a higher edition: a label in the notice colours.
    ''' </summary>
    Friend Class EditionNoticeLabel
        Inherits System.Windows.Forms.Label

        Friend Sub New()
            Me.AutoSize = False
            Me.ForeColor = Color.DarkRed
            Me.BackColor = SystemColors.Info
            Me.BorderStyle = BorderStyle.FixedSingle
            Me.TextAlign = ContentAlignment.MiddleLeft
        End Sub

    End Class

End Namespace
