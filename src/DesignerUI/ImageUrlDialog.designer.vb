Option Strict On
Option Explicit On
Imports System.Windows.Forms


Namespace DesignerUI
Partial Class ImageUrlDialog
    Inherits TagBinderBase
#Region "Windows Designer"
    'Required by the Windows Form Designer
    Friend ComponentContainer As System.ComponentModel.IContainer

    Friend WithEvents ImageUILIne As LineEditorControl
    Friend WithEvents txtImageUrl As System.Windows.Forms.TextBox
    Friend WithEvents lblImageUrl As System.Windows.Forms.Label

    Friend WithEvents lblImageInstructions As System.Windows.Forms.Label

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (ComponentContainer Is Nothing) Then
                ComponentContainer.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
#End Region

    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.ImageUILIne = New LineEditorControl()
        Me.txtImageUrl = New System.Windows.Forms.TextBox()
        Me.lblImageUrl = New System.Windows.Forms.Label()
        Me.lblImageInstructions = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'ImageUILIne
        '
        Me.ImageUILIne.Name = "ImageUILIne"
        Me.ImageUILIne.Location = New System.Drawing.Point(8, 8)
        Me.ImageUILIne.Size = New System.Drawing.Size(320, 14)
        Me.ImageUILIne.TabIndex = 0
        Me.Controls.Add(Me.ImageUILIne)
        '
        'txtImageUrl
        '
        Me.txtImageUrl.Name = "txtImageUrl"
        Me.txtImageUrl.Location = New System.Drawing.Point(8, 28)
        Me.txtImageUrl.Size = New System.Drawing.Size(320, 20)
        Me.txtImageUrl.TabIndex = 1
        Me.Controls.Add(Me.txtImageUrl)
        '
        'lblImageUrl
        '
        Me.lblImageUrl.Name = "lblImageUrl"
        Me.lblImageUrl.Location = New System.Drawing.Point(8, 54)
        Me.lblImageUrl.Size = New System.Drawing.Size(320, 20)
        Me.lblImageUrl.TabIndex = 2
        Me.Controls.Add(Me.lblImageUrl)
        '
        'lblImageInstructions
        '
        Me.lblImageInstructions.Name = "lblImageInstructions"
        Me.lblImageInstructions.Location = New System.Drawing.Point(8, 80)
        Me.lblImageInstructions.Size = New System.Drawing.Size(320, 20)
        Me.lblImageInstructions.TabIndex = 3
        Me.Controls.Add(Me.lblImageInstructions)
        '
        'ImageUrlDialog
        '
        Me.Name = "ImageUrlDialog"
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
