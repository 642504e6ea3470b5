' Builds a wizard step whose syntax editor is reached through a protected property over the
' EditorControl field. Its layout code places one 16x16 picture box at the top left of a scrolling
' 480x120 panel. The constructor must run InitializeComponent so that ComponentContainer and
' pbxBulb exist before anything uses them.
Option Strict On
Option Explicit On


Imports BaseClasses
Imports BaseClasses.Data
Namespace DesignerUI


Partial Friend Class CodeEditorStep
    Inherits TSWizards.BaseStep

    Friend Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub


    ''' <summary>
    ''' Reads and replaces the EditorControl field declared in the other part of this class, so
    ''' derived steps share one editor instance.
    ''' </summary>
    Protected Property custSelectionStepSyntaxEditor() As ActiproSoftware.SyntaxEditor.SyntaxEditor
        Get
            Return EditorControl
        End Get
        Set(ByVal value As ActiproSoftware.SyntaxEditor.SyntaxEditor)
            EditorControl = value
        End Set
    End Property

    ' ************************************************************************
    Protected Sub RefreshEditor()
    End Sub

    ' ************************************************************************
    Private Sub ChangeNamespaceMasterPath()
    End Sub

    ' ************************************************************************



    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.ComponentContainer = New System.ComponentModel.Container()
        Me.pbxBulb = New System.Windows.Forms.PictureBox()
        Me.SuspendLayout()
        '
        'pbxBulb
        '
        Me.pbxBulb.Name = "pbxBulb"
        Me.pbxBulb.Location = New System.Drawing.Point(8, 8)
        Me.pbxBulb.Size = New System.Drawing.Size(16, 16)
        Me.pbxBulb.TabIndex = 0
        Me.Controls.Add(Me.pbxBulb)
        '
        'CodeEditorStep
        '
        Me.AutoScroll = True
        Me.Size = New System.Drawing.Size(480, 120)
        Me.Name = "CodeEditorStep"
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
