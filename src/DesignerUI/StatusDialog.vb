Namespace DesignerUI
    ''' <summary>
    ''' The progress window of a long piece of background work (migrating an application or its
    ''' code customizations). Built with a work thread, it starts the thread when it is shown,
    ''' moves its bar one step for each status message the thread reports through its Context, and
    ''' ends (its ShowDialog returns OK) when the thread reports the outcome. Built without one,
    ''' it only stands for the window that gets the wait cursor while the designer is locked.
    ''' </summary>
    Public Class StatusDialog
        Inherits Form

        Private ReadOnly MessageLabelField As New Label()
        Private ReadOnly ProgressBarField As New ProgressBar()
        Private ReadOnly _work As GalvaVik.Designer.ProcessingThreadBase

        Friend Sub New()
            MyBase.New()
            MessageLabelField.SetBounds(8, 8, 320, 20)
            ProgressBarField.SetBounds(8, 34, 320, 16)
            Controls.Add(MessageLabelField)
            Controls.Add(ProgressBarField)
            FormBorderStyle = FormBorderStyle.FixedDialog
            StartPosition = FormStartPosition.CenterParent
            ClientSize = New Size(336, 58)
        End Sub

        Friend Sub New(ByVal title As String, ByVal maximum As Integer, ByVal minimum As Integer, ByVal stepSize As Integer, ByVal work As GalvaVik.Designer.ProcessingThreadBase)
            Me.New()
            Me.Text = title
            ProgressBarField.Minimum = minimum
            ProgressBarField.Maximum = Math.Max(minimum, maximum)
            ProgressBarField.Step = stepSize
            MessageLabelField.Text = ""
            _work = work
            If Not _work Is Nothing Then
                _work.Context = AddressOf OnStatusMessage
                AddHandler _work.ItemProcessed, AddressOf OnItemProcessed
            End If
        End Sub

        Protected Overrides Sub OnShown(ByVal e As EventArgs)
            MyBase.OnShown(e)
            If Not _work Is Nothing Then _work.StartWorker()
        End Sub

        ' Runs on the work thread: the label and bar are changed on the dialog's own thread.
        Private Sub OnStatusMessage(ByVal sender As Object, ByVal e As GalvaVik.Designer.StatusMessageEventArgs)
            If Me.InvokeRequired Then
                Me.BeginInvoke(New GalvaVik.Designer.SectionHandler(AddressOf OnStatusMessage), New Object() {sender, e})
                Return
            End If
            MessageLabelField.Text = e.Message
            If ProgressBarField.Value < ProgressBarField.Maximum Then ProgressBarField.PerformStep()
        End Sub

        Private Sub OnItemProcessed(ByVal args As GalvaVik.Designer.AppCreator)
            If Me.InvokeRequired Then
                Me.BeginInvoke(New GalvaVik.Designer.ProcessingThreadBase.ItemProcessedHandler(AddressOf OnItemProcessed), New Object() {args})
                Return
            End If
            If Not args.Success AndAlso Not args.ProcessingException Is Nothing Then
                MessageBox.Show(Me, args.ProcessingException.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            ' Its result ends the window's ShowDialog; a close request would be refused under Mono
            ' while the modal window it was opened from is the active one.
            DialogResult = DialogResult.OK
        End Sub
    End Class
End Namespace
