Imports System.ComponentModel
Imports System.Windows.Forms

Imports ActiproSoftware.SyntaxEditor
Namespace DesignerUI.Dialogs
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class XmlEditorDialog
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Components IsNot Nothing Then
            Components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Friend Components As System.ComponentModel.IContainer

    Friend WithEvents LayoutPanelValue As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OkButtonValue As System.Windows.Forms.Button
    Friend WithEvents CancelButtonValue As System.Windows.Forms.Button
    Friend WithEvents XmlEditorValue As ActiproSoftware.SyntaxEditor.SyntaxEditor
    Friend WithEvents DescriptionLabelValue As System.Windows.Forms.Label
    Friend WithEvents UserTipValue As GalvaVik.DesignerUI.InfoIconControl

    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Components = New System.ComponentModel.Container()
        Me.LayoutPanelValue = New System.Windows.Forms.TableLayoutPanel()
        Me.OkButtonValue = New System.Windows.Forms.Button()
        Me.CancelButtonValue = New System.Windows.Forms.Button()
        Me.DescriptionLabelValue = New System.Windows.Forms.Label()
        Me.UserTipValue = New GalvaVik.DesignerUI.InfoIconControl()
        Me.SuspendLayout()
        '
        'LayoutPanelValue
        '
        Me.LayoutPanelValue.Name = "LayoutPanelValue"
        Me.LayoutPanelValue.Location = New System.Drawing.Point(8, 8)
        Me.LayoutPanelValue.Size = New System.Drawing.Size(320, 96)
        Me.LayoutPanelValue.TabIndex = 0
        Me.Controls.Add(Me.LayoutPanelValue)
        '
        'OkButtonValue
        '
        Me.OkButtonValue.Name = "OkButtonValue"
        Me.OkButtonValue.Location = New System.Drawing.Point(8, 110)
        Me.OkButtonValue.Size = New System.Drawing.Size(90, 24)
        Me.OkButtonValue.TabIndex = 1
        Me.OkButtonValue.Text = "Ok Button Value"
        Me.Controls.Add(Me.OkButtonValue)
        '
        'CancelButtonValue
        '
        Me.CancelButtonValue.Name = "CancelButtonValue"
        Me.CancelButtonValue.Location = New System.Drawing.Point(8, 140)
        Me.CancelButtonValue.Size = New System.Drawing.Size(90, 24)
        Me.CancelButtonValue.TabIndex = 2
        Me.CancelButtonValue.Text = "Cancel Button Value"
        Me.Controls.Add(Me.CancelButtonValue)
        '
        'DescriptionLabelValue
        '
        Me.DescriptionLabelValue.Name = "DescriptionLabelValue"
        Me.DescriptionLabelValue.Location = New System.Drawing.Point(8, 170)
        Me.DescriptionLabelValue.Size = New System.Drawing.Size(320, 20)
        Me.DescriptionLabelValue.TabIndex = 3
        Me.DescriptionLabelValue.Text = "Description Label Value"
        Me.Controls.Add(Me.DescriptionLabelValue)
        '
        'UserTipValue
        '
        Me.UserTipValue.Name = "UserTipValue"
        Me.UserTipValue.Location = New System.Drawing.Point(8, 196)
        Me.UserTipValue.Size = New System.Drawing.Size(16, 16)
        Me.UserTipValue.TabIndex = 4
        Me.Controls.Add(Me.UserTipValue)
        '
        'XmlEditorDialog
        '
        Me.XmlEditorValue = New ActiproSoftware.SyntaxEditor.SyntaxEditor()
        Me.XmlEditorValue.Name = "XmlEditorValue"
        Me.XmlEditorValue.Location = New System.Drawing.Point(8, 218)
        Me.XmlEditorValue.Size = New System.Drawing.Size(320, 96)
        Me.Controls.Add(Me.XmlEditorValue)
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(480, 226)
        Me.Name = "XmlEditorDialog"
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
