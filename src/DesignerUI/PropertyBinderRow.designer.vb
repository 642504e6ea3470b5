Option Strict On
Option Explicit On

#Region " Imports "

Imports System.ComponentModel

#End Region

Namespace DesignerUI
Partial Class PropertyBinderRow
    Inherits System.Windows.Forms.UserControl

    Friend _components As IContainer
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If (Not (Me._components Is Nothing)) Then
                Me._components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents nameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents valueTextBox As System.Windows.Forms.TextBox
    Friend WithEvents typeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents deleteButton As System.Windows.Forms.Button


    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container()
        Me.nameTextBox = New System.Windows.Forms.TextBox()
        Me.valueTextBox = New System.Windows.Forms.TextBox()
        Me.typeComboBox = New System.Windows.Forms.ComboBox()
        Me.deleteButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'nameTextBox
        '
        Me.nameTextBox.Name = "nameTextBox"
        Me.nameTextBox.Location = New System.Drawing.Point(8, 8)
        Me.nameTextBox.Size = New System.Drawing.Size(320, 20)
        Me.nameTextBox.TabIndex = 0
        Me.Controls.Add(Me.nameTextBox)
        '
        'valueTextBox
        '
        Me.valueTextBox.Name = "valueTextBox"
        Me.valueTextBox.Location = New System.Drawing.Point(8, 34)
        Me.valueTextBox.Size = New System.Drawing.Size(320, 20)
        Me.valueTextBox.TabIndex = 1
        Me.Controls.Add(Me.valueTextBox)
        '
        'typeComboBox
        '
        Me.typeComboBox.Name = "typeComboBox"
        Me.typeComboBox.Location = New System.Drawing.Point(8, 60)
        Me.typeComboBox.Size = New System.Drawing.Size(320, 21)
        Me.typeComboBox.TabIndex = 2
        Me.Controls.Add(Me.typeComboBox)
        '
        'deleteButton
        '
        Me.deleteButton.Name = "deleteButton"
        Me.deleteButton.Location = New System.Drawing.Point(8, 87)
        Me.deleteButton.Size = New System.Drawing.Size(90, 24)
        Me.deleteButton.TabIndex = 3
        Me.deleteButton.Text = "Delete"
        Me.Controls.Add(Me.deleteButton)
        '
        'PropertyBinderRow
        '
        Me.AutoScroll = True
        Me.Size = New System.Drawing.Size(480, 125)
        Me.Name = "PropertyBinderRow"
        Me.ResumeLayout(False)
    End Sub
End Class 'PropertyBinderRow
End Namespace
