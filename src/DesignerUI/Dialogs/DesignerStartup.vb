Namespace DesignerUI

    ''' <summary>
    ''' How the page properties (bindings) dialog opens: on which tab, and in which binding mode.
    ''' </summary>
    Friend Class DesignerStartup

        Friend Enum StartingTab
            Styles
            Security
            Bindings
            Initialize
            Properties
            Record
        End Enum

        Friend Enum BindingMode
            DefaultMode
        End Enum

    End Class

End Namespace

Namespace DesignerUI.Dialogs

    ''' <summary>
    ''' The designer's start-up settings dialog: OK accepts and closes it. ApplyDesignerCulture puts
    ''' the current thread in the culture the designer itself works in (format strings, numbers and
    ''' dates are read and written culture-invariant).
    ''' </summary>
    Friend Class DesignerStartup
        Inherits System.Windows.Forms.Form

        Friend WithEvents cmdOK As New Button()
        Friend WithEvents cmdCancel As New Button()

        Friend Sub New()
            Me.Text = "Designer Start-up"
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.StartPosition = FormStartPosition.CenterParent
            Me.MinimizeBox = False
            Me.MaximizeBox = False
            Me.ShowInTaskbar = False
            Me.ClientSize = New Size(260, 64)
            cmdOK.Text = "OK"
            cmdOK.Location = New Point(92, 20)
            cmdCancel.Text = "Cancel"
            cmdCancel.DialogResult = DialogResult.Cancel
            cmdCancel.Location = New Point(174, 20)
            Me.Controls.Add(cmdOK)
            Me.Controls.Add(cmdCancel)
            Me.AcceptButton = cmdOK
            Me.CancelButton = cmdCancel
        End Sub

        Friend Shared Sub ApplyDesignerCulture()
            Threading.Thread.CurrentThread.CurrentCulture = Globalization.CultureInfo.InvariantCulture
        End Sub

        Friend Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
            Me.DialogResult = DialogResult.OK
            Me.Close()
        End Sub

    End Class

End Namespace
