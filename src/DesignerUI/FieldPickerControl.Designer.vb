Namespace DesignerUI
Partial Friend Class FieldPickerControl

    Friend Components As System.ComponentModel.IContainer
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (Components Is Nothing) Then
                Components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents AvailableFieldsBox As System.Windows.Forms.ListBox
    Friend WithEvents SelectedFieldsBox As System.Windows.Forms.ListBox
    Friend WithEvents SelectedFieldsCaption As System.Windows.Forms.Label
    Friend WithEvents AddFieldsControl As Genghis.Windows.Forms.ThemedButton
    Friend WithEvents RemoveFieldsControl As Genghis.Windows.Forms.ThemedButton
    Friend WithEvents MoveUpControl As System.Windows.Forms.Button
    Friend WithEvents MoveDownControl As System.Windows.Forms.Button
    Friend WithEvents AvailableFieldsCaption As System.Windows.Forms.Label
    Friend WithEvents InfoTipHost As InfoIconControl
    Friend WithEvents WarningCaption As System.Windows.Forms.Label

    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Components = New System.ComponentModel.Container()
        Me.AvailableFieldsBox = New System.Windows.Forms.ListBox()
        Me.SelectedFieldsBox = New System.Windows.Forms.ListBox()
        Me.SelectedFieldsCaption = New System.Windows.Forms.Label()
        Me.MoveUpControl = New System.Windows.Forms.Button()
        Me.MoveDownControl = New System.Windows.Forms.Button()
        Me.AvailableFieldsCaption = New System.Windows.Forms.Label()
        Me.InfoTipHost = New InfoIconControl()
        Me.WarningCaption = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'AvailableFieldsBox
        '
        Me.AvailableFieldsBox.Name = "AvailableFieldsBox"
        Me.AvailableFieldsBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.AvailableFieldsBox.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.AvailableFieldsBox.Location = New System.Drawing.Point(8, 26)
        Me.AvailableFieldsBox.Size = New System.Drawing.Size(190, 300)
        Me.AvailableFieldsBox.TabIndex = 0
        Me.Controls.Add(Me.AvailableFieldsBox)
        '
        'SelectedFieldsBox
        '
        Me.SelectedFieldsBox.Name = "SelectedFieldsBox"
        Me.SelectedFieldsBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SelectedFieldsBox.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.SelectedFieldsBox.Location = New System.Drawing.Point(304, 26)
        Me.SelectedFieldsBox.Size = New System.Drawing.Size(168, 300)
        Me.SelectedFieldsBox.TabIndex = 1
        Me.Controls.Add(Me.SelectedFieldsBox)
        '
        'SelectedFieldsCaption
        '
        Me.SelectedFieldsCaption.Name = "SelectedFieldsCaption"
        Me.SelectedFieldsCaption.Location = New System.Drawing.Point(304, 8)
        Me.SelectedFieldsCaption.Size = New System.Drawing.Size(168, 16)
        Me.SelectedFieldsCaption.TabIndex = 2
        Me.SelectedFieldsCaption.Text = "&Selected fields:"
        Me.Controls.Add(Me.SelectedFieldsCaption)
        '
        'MoveUpControl
        '
        Me.MoveUpControl.Name = "MoveUpControl"
        Me.MoveUpControl.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.MoveUpControl.Location = New System.Drawing.Point(304, 332)
        Me.MoveUpControl.Size = New System.Drawing.Size(90, 24)
        Me.MoveUpControl.TabIndex = 3
        Me.MoveUpControl.Text = "Move Up"
        Me.Controls.Add(Me.MoveUpControl)
        '
        'MoveDownControl
        '
        Me.MoveDownControl.Name = "MoveDownControl"
        Me.MoveDownControl.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.MoveDownControl.Location = New System.Drawing.Point(400, 332)
        Me.MoveDownControl.Size = New System.Drawing.Size(90, 24)
        Me.MoveDownControl.TabIndex = 4
        Me.MoveDownControl.Text = "Move Down"
        Me.Controls.Add(Me.MoveDownControl)
        '
        'AvailableFieldsCaption
        '
        Me.AvailableFieldsCaption.Name = "AvailableFieldsCaption"
        Me.AvailableFieldsCaption.Location = New System.Drawing.Point(8, 8)
        Me.AvailableFieldsCaption.Size = New System.Drawing.Size(190, 16)
        Me.AvailableFieldsCaption.TabIndex = 5
        Me.AvailableFieldsCaption.Text = "&Available fields:"
        Me.Controls.Add(Me.AvailableFieldsCaption)
        '
        'InfoTipHost
        '
        Me.InfoTipHost.Name = "InfoTipHost"
        Me.InfoTipHost.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.InfoTipHost.Location = New System.Drawing.Point(8, 336)
        Me.InfoTipHost.Size = New System.Drawing.Size(16, 16)
        Me.InfoTipHost.TabIndex = 6
        Me.Controls.Add(Me.InfoTipHost)
        '
        'WarningCaption
        '
        Me.WarningCaption.Name = "WarningCaption"
        Me.WarningCaption.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.WarningCaption.Location = New System.Drawing.Point(28, 336)
        Me.WarningCaption.Size = New System.Drawing.Size(270, 40)
        Me.WarningCaption.TabIndex = 7
        Me.Controls.Add(Me.WarningCaption)
        '
        'FieldPickerControl
        '
        Me.AddFieldsControl = New Genghis.Windows.Forms.ThemedButton()
        Me.AddFieldsControl.Name = "AddFieldsControl"
        Me.AddFieldsControl.Location = New System.Drawing.Point(206, 100)
        Me.AddFieldsControl.Size = New System.Drawing.Size(90, 24)
        Me.AddFieldsControl.Text = "Add Fields"
        Me.Controls.Add(Me.AddFieldsControl)
        Me.RemoveFieldsControl = New Genghis.Windows.Forms.ThemedButton()
        Me.RemoveFieldsControl.Name = "RemoveFieldsControl"
        Me.RemoveFieldsControl.Location = New System.Drawing.Point(206, 130)
        Me.RemoveFieldsControl.Size = New System.Drawing.Size(90, 24)
        Me.RemoveFieldsControl.Text = "Remove Fields"
        Me.Controls.Add(Me.RemoveFieldsControl)
        Me.Size = New System.Drawing.Size(480, 380)
        Me.Name = "FieldPickerControl"
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
