Namespace DesignerUI

Partial Class PostSaveStep
    Inherits GalvaVik.DesignerUI.BaseForm

#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents SendEmailRadio As System.Windows.Forms.RadioButton
    Friend WithEvents StayRadio As System.Windows.Forms.RadioButton
    Friend WithEvents GoToPageButtonsPanel As System.Windows.Forms.Panel
    Friend WithEvents EnterpriseImageControl As GalvaVik.DesignerUI.InfoIconControl
    Friend WithEvents CloseWindowRadio As System.Windows.Forms.RadioButton
    Friend WithEvents GoToUrlRadio As System.Windows.Forms.RadioButton
    Friend WithEvents GoBackRadio As System.Windows.Forms.RadioButton
    Friend WithEvents GoBackRefreshRadio As System.Windows.Forms.RadioButton

#End Region


    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.SendEmailRadio = New System.Windows.Forms.RadioButton()
        Me.StayRadio = New System.Windows.Forms.RadioButton()
        Me.GoToPageButtonsPanel = New System.Windows.Forms.Panel()
        Me.EnterpriseImageControl = New GalvaVik.DesignerUI.InfoIconControl()
        Me.CloseWindowRadio = New System.Windows.Forms.RadioButton()
        Me.GoToUrlRadio = New System.Windows.Forms.RadioButton()
        Me.GoBackRadio = New System.Windows.Forms.RadioButton()
        Me.GoBackRefreshRadio = New System.Windows.Forms.RadioButton()
        Me.SuspendLayout()
        '
        'SendEmailRadio
        '
        Me.SendEmailRadio.Name = "SendEmailRadio"
        Me.SendEmailRadio.Location = New System.Drawing.Point(8, 8)
        Me.SendEmailRadio.Size = New System.Drawing.Size(320, 20)
        Me.SendEmailRadio.TabIndex = 0
        Me.SendEmailRadio.Text = "Send Email"
        Me.Controls.Add(Me.SendEmailRadio)
        '
        'StayRadio
        '
        Me.StayRadio.Name = "StayRadio"
        Me.StayRadio.Location = New System.Drawing.Point(8, 34)
        Me.StayRadio.Size = New System.Drawing.Size(320, 20)
        Me.StayRadio.TabIndex = 1
        Me.StayRadio.Text = "Stay"
        Me.Controls.Add(Me.StayRadio)
        '
        'GoToPageButtonsPanel
        '
        Me.GoToPageButtonsPanel.Name = "GoToPageButtonsPanel"
        Me.GoToPageButtonsPanel.Location = New System.Drawing.Point(8, 60)
        Me.GoToPageButtonsPanel.Size = New System.Drawing.Size(320, 96)
        Me.GoToPageButtonsPanel.TabIndex = 2
        Me.Controls.Add(Me.GoToPageButtonsPanel)
        '
        'EnterpriseImageControl
        '
        Me.EnterpriseImageControl.Name = "EnterpriseImageControl"
        Me.EnterpriseImageControl.Location = New System.Drawing.Point(8, 162)
        Me.EnterpriseImageControl.Size = New System.Drawing.Size(16, 16)
        Me.EnterpriseImageControl.TabIndex = 3
        Me.Controls.Add(Me.EnterpriseImageControl)
        '
        'CloseWindowRadio
        '
        Me.CloseWindowRadio.Name = "CloseWindowRadio"
        Me.CloseWindowRadio.Location = New System.Drawing.Point(8, 184)
        Me.CloseWindowRadio.Size = New System.Drawing.Size(320, 20)
        Me.CloseWindowRadio.TabIndex = 4
        Me.CloseWindowRadio.Text = "Close Window"
        Me.Controls.Add(Me.CloseWindowRadio)
        '
        'GoToUrlRadio
        '
        Me.GoToUrlRadio.Name = "GoToUrlRadio"
        Me.GoToUrlRadio.Location = New System.Drawing.Point(8, 210)
        Me.GoToUrlRadio.Size = New System.Drawing.Size(320, 20)
        Me.GoToUrlRadio.TabIndex = 5
        Me.GoToUrlRadio.Text = "Go To Url"
        Me.Controls.Add(Me.GoToUrlRadio)
        '
        'GoBackRadio
        '
        Me.GoBackRadio.Name = "GoBackRadio"
        Me.GoBackRadio.Location = New System.Drawing.Point(8, 236)
        Me.GoBackRadio.Size = New System.Drawing.Size(320, 20)
        Me.GoBackRadio.TabIndex = 6
        Me.GoBackRadio.Text = "Go Back"
        Me.Controls.Add(Me.GoBackRadio)
        '
        'GoBackRefreshRadio
        '
        Me.GoBackRefreshRadio.Name = "GoBackRefreshRadio"
        Me.GoBackRefreshRadio.Location = New System.Drawing.Point(8, 262)
        Me.GoBackRefreshRadio.Size = New System.Drawing.Size(320, 20)
        Me.GoBackRefreshRadio.TabIndex = 7
        Me.GoBackRefreshRadio.Text = "Go Back Refresh"
        Me.Controls.Add(Me.GoBackRefreshRadio)
        '
        'PostSaveStep
        '
        Me.AutoScroll = True
        Me.Size = New System.Drawing.Size(480, 296)
        Me.Name = "PostSaveStep"
        Me.ResumeLayout(False)
    End Sub
End Class

End Namespace
