Namespace DesignerUI
Partial Friend Class StartPageSettingsForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (_components Is Nothing) Then
                _components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Friend _components As System.ComponentModel.IContainer

    Friend WithEvents _startPageLabel As System.Windows.Forms.Label
    Friend WithEvents _errorPageLabel As System.Windows.Forms.Label
    Friend WithEvents _forbiddenPageLabel As System.Windows.Forms.Label
    Friend WithEvents _signInPageLabel As System.Windows.Forms.Label
    Friend WithEvents _signOutPageLabel As System.Windows.Forms.Label
    Friend WithEvents _instructionsLabel As System.Windows.Forms.Label
    Friend WithEvents _startPageComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents _errorPageComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents _forbiddenPageComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents _signInPageComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents _signOutPageComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents _okButton As System.Windows.Forms.Button
    Friend WithEvents _cancelButton As System.Windows.Forms.Button
    Friend WithEvents _helpButton As System.Windows.Forms.Button
    Friend WithEvents _errorProvider As System.Windows.Forms.ErrorProvider


    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container()
        Me._startPageLabel = New System.Windows.Forms.Label()
        Me._errorPageLabel = New System.Windows.Forms.Label()
        Me._forbiddenPageLabel = New System.Windows.Forms.Label()
        Me._signInPageLabel = New System.Windows.Forms.Label()
        Me._signOutPageLabel = New System.Windows.Forms.Label()
        Me._instructionsLabel = New System.Windows.Forms.Label()
        Me._startPageComboBox = New System.Windows.Forms.ComboBox()
        Me._errorPageComboBox = New System.Windows.Forms.ComboBox()
        Me._forbiddenPageComboBox = New System.Windows.Forms.ComboBox()
        Me._signInPageComboBox = New System.Windows.Forms.ComboBox()
        Me._signOutPageComboBox = New System.Windows.Forms.ComboBox()
        Me._okButton = New System.Windows.Forms.Button()
        Me._cancelButton = New System.Windows.Forms.Button()
        Me._helpButton = New System.Windows.Forms.Button()
        Me._errorProvider = New System.Windows.Forms.ErrorProvider(Me._components)
        Me.SuspendLayout()
        '
        '_startPageLabel
        '
        Me._startPageLabel.Name = "_startPageLabel"
        Me._startPageLabel.Location = New System.Drawing.Point(8, 11)
        Me._startPageLabel.Size = New System.Drawing.Size(120, 20)
        Me._startPageLabel.TabIndex = 0
        Me._startPageLabel.Text = "Start Page"
        Me.Controls.Add(Me._startPageLabel)
        '
        '_errorPageLabel
        '
        Me._errorPageLabel.Name = "_errorPageLabel"
        Me._errorPageLabel.Location = New System.Drawing.Point(8, 38)
        Me._errorPageLabel.Size = New System.Drawing.Size(120, 20)
        Me._errorPageLabel.TabIndex = 1
        Me._errorPageLabel.Text = "Error Page"
        Me.Controls.Add(Me._errorPageLabel)
        '
        '_forbiddenPageLabel
        '
        Me._forbiddenPageLabel.Name = "_forbiddenPageLabel"
        Me._forbiddenPageLabel.Location = New System.Drawing.Point(8, 65)
        Me._forbiddenPageLabel.Size = New System.Drawing.Size(120, 20)
        Me._forbiddenPageLabel.TabIndex = 2
        Me._forbiddenPageLabel.Text = "Forbidden Page"
        Me.Controls.Add(Me._forbiddenPageLabel)
        '
        '_signInPageLabel
        '
        Me._signInPageLabel.Name = "_signInPageLabel"
        Me._signInPageLabel.Location = New System.Drawing.Point(8, 92)
        Me._signInPageLabel.Size = New System.Drawing.Size(120, 20)
        Me._signInPageLabel.TabIndex = 3
        Me._signInPageLabel.Text = "Sign In Page"
        Me.Controls.Add(Me._signInPageLabel)
        '
        '_signOutPageLabel
        '
        Me._signOutPageLabel.Name = "_signOutPageLabel"
        Me._signOutPageLabel.Location = New System.Drawing.Point(8, 119)
        Me._signOutPageLabel.Size = New System.Drawing.Size(120, 20)
        Me._signOutPageLabel.TabIndex = 4
        Me._signOutPageLabel.Text = "Sign Out Page"
        Me.Controls.Add(Me._signOutPageLabel)
        '
        '_instructionsLabel
        '
        Me._instructionsLabel.Name = "_instructionsLabel"
        Me._instructionsLabel.Location = New System.Drawing.Point(8, 143)
        Me._instructionsLabel.Size = New System.Drawing.Size(450, 32)
        Me._instructionsLabel.TabIndex = 5
        Me._instructionsLabel.Text = "Choose the pages of the application to open first, on an error, on a forbidden page, to sign in and after signing out."
        Me.Controls.Add(Me._instructionsLabel)
        '
        '_startPageComboBox
        '
        Me._startPageComboBox.Name = "_startPageComboBox"
        Me._startPageComboBox.Location = New System.Drawing.Point(130, 8)
        Me._startPageComboBox.Size = New System.Drawing.Size(320, 21)
        Me._startPageComboBox.TabIndex = 6
        Me.Controls.Add(Me._startPageComboBox)
        '
        '_errorPageComboBox
        '
        Me._errorPageComboBox.Name = "_errorPageComboBox"
        Me._errorPageComboBox.Location = New System.Drawing.Point(130, 35)
        Me._errorPageComboBox.Size = New System.Drawing.Size(320, 21)
        Me._errorPageComboBox.TabIndex = 7
        Me.Controls.Add(Me._errorPageComboBox)
        '
        '_forbiddenPageComboBox
        '
        Me._forbiddenPageComboBox.Name = "_forbiddenPageComboBox"
        Me._forbiddenPageComboBox.Location = New System.Drawing.Point(130, 62)
        Me._forbiddenPageComboBox.Size = New System.Drawing.Size(320, 21)
        Me._forbiddenPageComboBox.TabIndex = 8
        Me.Controls.Add(Me._forbiddenPageComboBox)
        '
        '_signInPageComboBox
        '
        Me._signInPageComboBox.Name = "_signInPageComboBox"
        Me._signInPageComboBox.Location = New System.Drawing.Point(130, 89)
        Me._signInPageComboBox.Size = New System.Drawing.Size(320, 21)
        Me._signInPageComboBox.TabIndex = 9
        Me.Controls.Add(Me._signInPageComboBox)
        '
        '_signOutPageComboBox
        '
        Me._signOutPageComboBox.Name = "_signOutPageComboBox"
        Me._signOutPageComboBox.Location = New System.Drawing.Point(130, 116)
        Me._signOutPageComboBox.Size = New System.Drawing.Size(320, 21)
        Me._signOutPageComboBox.TabIndex = 10
        Me.Controls.Add(Me._signOutPageComboBox)
        '
        '_okButton
        '
        Me._okButton.Name = "_okButton"
        Me._okButton.Location = New System.Drawing.Point(164, 182)
        Me._okButton.Size = New System.Drawing.Size(90, 24)
        Me._okButton.TabIndex = 11
        Me._okButton.Text = "OK"
        Me.Controls.Add(Me._okButton)
        '
        '_cancelButton
        '
        Me._cancelButton.Name = "_cancelButton"
        Me._cancelButton.Location = New System.Drawing.Point(260, 182)
        Me._cancelButton.Size = New System.Drawing.Size(90, 24)
        Me._cancelButton.TabIndex = 12
        Me._cancelButton.Text = "Cancel"
        Me.Controls.Add(Me._cancelButton)
        '
        '_helpButton
        '
        Me._helpButton.Name = "_helpButton"
        Me._helpButton.Location = New System.Drawing.Point(356, 182)
        Me._helpButton.Size = New System.Drawing.Size(90, 24)
        Me._helpButton.TabIndex = 13
        Me._helpButton.Text = "Help"
        Me.Controls.Add(Me._helpButton)
        '
        'StartPageSettingsForm
        '
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(466, 216)
        Me.Text = "Configure Start Page"
        Me.Name = "StartPageSettingsForm"
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
