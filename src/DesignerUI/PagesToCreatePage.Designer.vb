Namespace DesignerUI
Partial Friend Class PagesToCreatePage
    Inherits GalvaVik.DesignerUI.WizardStep
    Friend WithEvents PagesToCreate As System.Windows.Forms.TreeView
    Friend WithEvents PageCountLabel As System.Windows.Forms.Label
    Friend WithEvents NotAllPageTypesLabel As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Friend _components As System.ComponentModel.IContainer

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If (disposing) Then
            If Not (_components Is Nothing) Then
                _components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents ContentsPanel As System.Windows.Forms.Panel
    Friend WithEvents CalloutPictureBox As System.Windows.Forms.PictureBox

    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container()
        Me.PagesToCreate = New System.Windows.Forms.TreeView()
        Me.PageCountLabel = New System.Windows.Forms.Label()
        Me.NotAllPageTypesLabel = New System.Windows.Forms.Label()
        Me.ContentsPanel = New System.Windows.Forms.Panel()
        Me.CalloutPictureBox = New System.Windows.Forms.PictureBox()
        Me.SuspendLayout()
        '
        'PagesToCreate
        '
        Me.PagesToCreate.Name = "PagesToCreate"
        Me.PagesToCreate.Location = New System.Drawing.Point(8, 8)
        Me.PagesToCreate.Size = New System.Drawing.Size(320, 96)
        Me.PagesToCreate.TabIndex = 0
        Me.Controls.Add(Me.PagesToCreate)
        '
        'PageCountLabel
        '
        Me.PageCountLabel.Name = "PageCountLabel"
        Me.PageCountLabel.Location = New System.Drawing.Point(8, 110)
        Me.PageCountLabel.Size = New System.Drawing.Size(320, 20)
        Me.PageCountLabel.TabIndex = 1
        Me.PageCountLabel.Text = "Page Count"
        Me.Controls.Add(Me.PageCountLabel)
        '
        'NotAllPageTypesLabel
        '
        Me.NotAllPageTypesLabel.Name = "NotAllPageTypesLabel"
        Me.NotAllPageTypesLabel.Location = New System.Drawing.Point(8, 136)
        Me.NotAllPageTypesLabel.Size = New System.Drawing.Size(320, 20)
        Me.NotAllPageTypesLabel.TabIndex = 2
        Me.NotAllPageTypesLabel.Text = "Not All Page Types"
        Me.Controls.Add(Me.NotAllPageTypesLabel)
        '
        'ContentsPanel
        '
        Me.ContentsPanel.Name = "ContentsPanel"
        Me.ContentsPanel.Location = New System.Drawing.Point(8, 162)
        Me.ContentsPanel.Size = New System.Drawing.Size(320, 96)
        Me.ContentsPanel.TabIndex = 3
        Me.Controls.Add(Me.ContentsPanel)
        '
        'CalloutPictureBox
        '
        Me.CalloutPictureBox.Name = "CalloutPictureBox"
        Me.CalloutPictureBox.Location = New System.Drawing.Point(8, 264)
        Me.CalloutPictureBox.Size = New System.Drawing.Size(16, 16)
        Me.CalloutPictureBox.TabIndex = 4
        Me.Controls.Add(Me.CalloutPictureBox)
        '
        'PagesToCreatePage
        '
        Me.AutoScroll = True
        Me.Size = New System.Drawing.Size(480, 294)
        Me.Name = "PagesToCreatePage"
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
