Namespace DesignerUI

    ''' <summary>
    ''' Shows an exception that reached the UI thread: its message, and below it the full text of
    ''' the exception with its inner exceptions and stack traces, with a button that copies that
    ''' text to the clipboard.
    ''' </summary>
    Friend Class GlobalErrorDialog
        Inherits System.Windows.Forms.Form

        Friend ReadOnly MessageLabel As New Label()
        Friend ReadOnly DetailsTextBox As New TextBox()
        Friend WithEvents CopyButton As New Button()
        Friend ReadOnly CloseButton As New Button()

        Friend Sub New(ByVal ex As Exception)
            Me.Text = "Unexpected Error"
            Me.FormBorderStyle = FormBorderStyle.Sizable
            Me.StartPosition = FormStartPosition.CenterScreen
            Me.ClientSize = New Size(520, 320)
            Me.MinimizeBox = False
            Me.MaximizeBox = False
            Me.ShowInTaskbar = False

            MessageLabel.Text = If(ex Is Nothing, "", ex.Message)
            MessageLabel.Dock = DockStyle.Top
            MessageLabel.Height = 48
            MessageLabel.Padding = New Padding(8)

            DetailsTextBox.Multiline = True
            DetailsTextBox.ReadOnly = True
            DetailsTextBox.ScrollBars = ScrollBars.Both
            DetailsTextBox.WordWrap = False
            DetailsTextBox.Dock = DockStyle.Fill
            DetailsTextBox.Text = If(ex Is Nothing, "", ex.ToString())

            Dim buttons As New FlowLayoutPanel()
            buttons.FlowDirection = FlowDirection.RightToLeft
            buttons.Dock = DockStyle.Bottom
            buttons.Height = 36
            CloseButton.Text = "Close"
            CloseButton.DialogResult = DialogResult.OK
            CopyButton.Text = "Copy"
            buttons.Controls.Add(CloseButton)
            buttons.Controls.Add(CopyButton)

            Me.Controls.Add(DetailsTextBox)
            Me.Controls.Add(MessageLabel)
            Me.Controls.Add(buttons)
            Me.AcceptButton = CloseButton
            Me.CancelButton = CloseButton
        End Sub

        ''' <summary>
        ''' No dialog for a missing exception, nor for a thread being aborted on purpose.
        ''' </summary>
        Friend Shared Function ExceptionDialogNeeded(ByVal ex As Exception) As Boolean
            If ex Is Nothing Then Return False
            If TypeOf ex Is Threading.ThreadAbortException Then Return False
            Return True
        End Function

        Private Sub CopyButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CopyButton.Click
            Try
                Clipboard.SetText(DetailsTextBox.Text)
            Catch ex As Exception
            End Try
        End Sub

    End Class

End Namespace
