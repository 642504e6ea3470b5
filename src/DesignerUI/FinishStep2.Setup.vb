' A finish step built on the code editor step. It adds a description label and a file name label
' after the base layout, then runs Init.
Option Strict On
Option Explicit On


Imports BaseClasses
Imports BaseClasses.Data

Imports TSWizards

Namespace DesignerUI
Partial Friend Class FinishStep2
    Inherits CodeEditorStep


    Friend Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        Init()
    End Sub


    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.lblFinishDescription = New System.Windows.Forms.Label()
        Me.lblFileName = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'lblFinishDescription
        '
        Me.lblFinishDescription.Name = "lblFinishDescription"
        Me.lblFinishDescription.Location = New System.Drawing.Point(8, 8)
        Me.lblFinishDescription.Size = New System.Drawing.Size(320, 20)
        Me.lblFinishDescription.TabIndex = 0
        Me.lblFinishDescription.Text = "Finish Description"
        Me.Controls.Add(Me.lblFinishDescription)
        '
        'lblFileName
        '
        Me.lblFileName.Name = "lblFileName"
        Me.lblFileName.Location = New System.Drawing.Point(8, 34)
        Me.lblFileName.Size = New System.Drawing.Size(320, 20)
        Me.lblFileName.TabIndex = 1
        Me.lblFileName.Text = "File Name"
        Me.Controls.Add(Me.lblFileName)
        '
        'FinishStep2
        '
        Me.AutoScroll = True
        Me.Size = New System.Drawing.Size(480, 120)
        Me.Name = "FinishStep2"
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
