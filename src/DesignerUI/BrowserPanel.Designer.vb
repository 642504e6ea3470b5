Namespace DesignerUI
Partial Friend Class BrowserPanel
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso ComponentContainer IsNot Nothing Then
                ComponentContainer.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Friend ComponentContainer As System.ComponentModel.IContainer

    Friend WithEvents AxWebBrowser2 As System.Windows.Forms.WebBrowser

    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.ComponentContainer = New System.ComponentModel.Container()
        Me.AxWebBrowser2 = New System.Windows.Forms.WebBrowser()
        Me.SuspendLayout()
        '
        'AxWebBrowser2
        '
        Me.AxWebBrowser2.Name = "AxWebBrowser2"
        Me.AxWebBrowser2.Location = New System.Drawing.Point(8, 8)
        Me.AxWebBrowser2.Size = New System.Drawing.Size(320, 96)
        Me.AxWebBrowser2.TabIndex = 0
        Me.Controls.Add(Me.AxWebBrowser2)
        '
        'BrowserPanel
        '
        Me.AutoScroll = True
        Me.Size = New System.Drawing.Size(480, 120)
        Me.Name = "BrowserPanel"
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
