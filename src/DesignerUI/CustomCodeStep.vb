' A wizard step that hosts a syntax editor beneath a completion label and a picture box. Its
' constructor hooks the base step's ValidateStep event once the controls exist.
Option Explicit On 
Option Strict On

Imports BaseClasses.Resources

Imports TSWizards

Namespace DesignerUI

Partial Friend Class CustomCodeStep

    Inherits TSWizards.BaseStep

    Friend ScriptPath As String
    Friend ScriptName As String
    Friend ErrorList As ArrayList = Nothing
    Friend IsCodeValid As Boolean = True
    Friend Ready As Boolean = True

    Friend Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call
        AddHandler MyBase.ValidateStep, AddressOf CustomCodeStep_ValidateStep
    End Sub

    'Control clean-up code
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Only explicit disposal releases the component container, which owns the error provider
        ' created with it; the base call runs either way.
        If disposing Then
            If Not (Components Is Nothing) Then
                Components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

#Region " Windows Form Designer generated code "

    'Required by the Windows Form Designer
    Friend Components As System.ComponentModel.IContainer

    Friend WithEvents ErrorProviderControl As System.Windows.Forms.ErrorProvider
    ''' <summary>
    ''' Created and added last in InitializeComponent, placed 56 pixels down so it sits below the
    ''' label and the picture box.
    ''' </summary>
    Friend WithEvents CodeEditor As ActiproSoftware.SyntaxEditor.SyntaxEditor
    Friend WithEvents CompletedLabelControl As System.Windows.Forms.Label
    Friend WithEvents CompletedCheckControl As System.Windows.Forms.PictureBox

#End Region


    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Components = New System.ComponentModel.Container()
        Me.ErrorProviderControl = New System.Windows.Forms.ErrorProvider(Me.Components)
        Me.CompletedLabelControl = New System.Windows.Forms.Label()
        Me.CompletedCheckControl = New System.Windows.Forms.PictureBox()
        Me.SuspendLayout()
        '
        'CompletedLabelControl
        '
        Me.CompletedLabelControl.Name = "CompletedLabelControl"
        Me.CompletedLabelControl.Location = New System.Drawing.Point(8, 8)
        Me.CompletedLabelControl.Size = New System.Drawing.Size(320, 20)
        Me.CompletedLabelControl.TabIndex = 0
        Me.CompletedLabelControl.Text = "Completed Label"
        Me.Controls.Add(Me.CompletedLabelControl)
        '
        'CompletedCheckControl
        '
        Me.CompletedCheckControl.Name = "CompletedCheckControl"
        Me.CompletedCheckControl.Location = New System.Drawing.Point(8, 34)
        Me.CompletedCheckControl.Size = New System.Drawing.Size(16, 16)
        Me.CompletedCheckControl.TabIndex = 1
        Me.Controls.Add(Me.CompletedCheckControl)
        '
        'CustomCodeStep
        '
        Me.CodeEditor = New ActiproSoftware.SyntaxEditor.SyntaxEditor()
        Me.CodeEditor.Name = "CodeEditor"
        Me.CodeEditor.Location = New System.Drawing.Point(8, 56)
        Me.CodeEditor.Size = New System.Drawing.Size(320, 96)
        Me.Controls.Add(Me.CodeEditor)
        Me.AutoScroll = True
        Me.Size = New System.Drawing.Size(480, 120)
        Me.Name = "CustomCodeStep"
        Me.ResumeLayout(False)
    End Sub
End Class ' Class CustomCodeStep

End Namespace
