Partial Class FileHandlingOptionsForm
#Region " Windows Form Designer generated code "

    'Required by the Windows Form Designer
    Friend Components As System.ComponentModel.IContainer

    Friend WithEvents btnHelp As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not (Components Is Nothing) Then
                    Components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Friend WithEvents rbnAlert As System.Windows.Forms.RadioButton
    Friend WithEvents rbnOverwrite As System.Windows.Forms.RadioButton
    Friend WithEvents gbxFileHandling As System.Windows.Forms.GroupBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents bntCancel As System.Windows.Forms.Button

#End Region

End Class
