Partial Class NoObjectTabPage
	Inherits System.Windows.Forms.TabPage

	Friend WithEvents lblNoObject As System.Windows.Forms.Label

	Private Sub InitializeComponent()
		'
		'lblNoObject
		'
		Me.lblNoObject = New System.Windows.Forms.Label
		Me.lblNoObject.Location = New System.Drawing.Point(6, 70)
		Me.lblNoObject.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.lblNoObject.Name = "NoObject"
		Me.lblNoObject.Text = "There is no objects to drag and drop into this page object."
		Me.lblNoObject.Size = New System.Drawing.Size(230, 100)
		Me.lblNoObject.TabIndex = 6
		'
		'NoObjectTabPage
		'
		Me.Location = New System.Drawing.Point(4, 22)
		Me.Name = "NoObject"
		Me.Size = New System.Drawing.Size(242, 582)
		Me.Controls.Add(Me.lblNoObject)
		Me.TabIndex = 4
		Me.Text = "NoObject"
		Me.UseVisualStyleBackColor = True
	End Sub
End Class
