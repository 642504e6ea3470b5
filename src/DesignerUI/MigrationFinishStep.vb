Option Explicit On 
Option Strict On

Imports BaseClasses.Resources

Imports TSWizards

Namespace DesignerUI

Partial Friend Class MigrationFinishStep

    Inherits TSWizards.BaseStep

    ''' <summary>
    ''' This step attaches no ValidateStep handler, unlike the backup and warning steps.
    ''' </summary>
    Friend TitleText As String
    Friend BodyText As String

    Friend Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    'Control clean-up code
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed components are released only on an explicit Dispose call, not from the
        ' finalizer.
        If disposing Then
            ' Components is a Friend field that is assigned only in InitializeComponent, so it is
            ' checked before use.
            If Not (Components Is Nothing) Then
                Components.Dispose()
            End If
        End If
        ' Runs on both paths so that BaseStep and its child controls are released too.
        MyBase.Dispose(disposing)
    End Sub

#Region " Windows Form Designer generated code "

    'Required by the Windows Form Designer
    Friend Components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Controls stack at x=8 with tops 26 pixels apart: 8, 34, 60 and 86.
    ''' </summary>
    Friend WithEvents HelpLinkControl As System.Windows.Forms.LinkLabel
    Friend WithEvents DescriptionLabelControl As System.Windows.Forms.Label
    ''' <summary>
    ''' Created last and placed at y=108; with a height of 96 it ends at 204, past the 120-pixel
    ''' step height, so AutoScroll adds a scroll bar to reach it.
    ''' </summary>
    Friend WithEvents FinishEditorControl As ActiproSoftware.SyntaxEditor.SyntaxEditor
    Friend WithEvents WarningLabel As System.Windows.Forms.Label
    Friend WithEvents WarningIconControl As System.Windows.Forms.PictureBox

#End Region

    ''' <summary>
    ''' Opens the same "ConfirmMigration" topic as the warning step. Renaming the topic means
    ''' changing both steps.
    ''' </summary>
    Private Sub HelpLinkControl_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles HelpLinkControl.LinkClicked
        ' Explore the help link
        HelpLauncher.ShowHelpTopic(Me, "ConfirmMigration")
    End Sub


    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Components = New System.ComponentModel.Container()
        Me.HelpLinkControl = New System.Windows.Forms.LinkLabel()
        Me.DescriptionLabelControl = New System.Windows.Forms.Label()
        Me.WarningLabel = New System.Windows.Forms.Label()
        Me.WarningIconControl = New System.Windows.Forms.PictureBox()
        Me.SuspendLayout()
        '
        'HelpLinkControl
        '
        Me.HelpLinkControl.Name = "HelpLinkControl"
        Me.HelpLinkControl.Location = New System.Drawing.Point(8, 8)
        Me.HelpLinkControl.Size = New System.Drawing.Size(320, 20)
        Me.HelpLinkControl.TabIndex = 0
        Me.HelpLinkControl.Text = "Help Link"
        Me.Controls.Add(Me.HelpLinkControl)
        '
        'DescriptionLabelControl
        '
        Me.DescriptionLabelControl.Name = "DescriptionLabelControl"
        Me.DescriptionLabelControl.Location = New System.Drawing.Point(8, 34)
        Me.DescriptionLabelControl.Size = New System.Drawing.Size(320, 20)
        Me.DescriptionLabelControl.TabIndex = 1
        Me.DescriptionLabelControl.Text = "Description Label"
        Me.Controls.Add(Me.DescriptionLabelControl)
        '
        'WarningLabel
        '
        Me.WarningLabel.Name = "WarningLabel"
        Me.WarningLabel.Location = New System.Drawing.Point(8, 60)
        Me.WarningLabel.Size = New System.Drawing.Size(320, 20)
        Me.WarningLabel.TabIndex = 2
        Me.WarningLabel.Text = "Warning"
        Me.Controls.Add(Me.WarningLabel)
        '
        'WarningIconControl
        '
        Me.WarningIconControl.Name = "WarningIconControl"
        Me.WarningIconControl.Location = New System.Drawing.Point(8, 86)
        Me.WarningIconControl.Size = New System.Drawing.Size(16, 16)
        Me.WarningIconControl.TabIndex = 3
        Me.Controls.Add(Me.WarningIconControl)
        '
        'MigrationFinishStep
        '
        Me.FinishEditorControl = New ActiproSoftware.SyntaxEditor.SyntaxEditor()
        Me.FinishEditorControl.Name = "FinishEditorControl"
        Me.FinishEditorControl.Location = New System.Drawing.Point(8, 108)
        Me.FinishEditorControl.Size = New System.Drawing.Size(320, 96)
        Me.Controls.Add(Me.FinishEditorControl)
        Me.AutoScroll = True
        Me.Size = New System.Drawing.Size(480, 120)
        Me.Name = "MigrationFinishStep"
        Me.ResumeLayout(False)
    End Sub
End Class ' Class MigrationFinishStep

End Namespace
