Namespace DesignerUI

Partial Class AddPanelBaseStep
    Inherits TSWizards.BaseStep

#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (Components Is Nothing) Then
                Components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents BulbPicture As System.Windows.Forms.PictureBox
    'Required by the Windows Form Designer 
    Friend Components As System.ComponentModel.IContainer


    'NOTE: The following procedure is required by the Windows Form Designer 
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Protected Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(AddPanelBaseStep))
        Me.BulbPicture = New System.Windows.Forms.PictureBox
        Me.SuspendLayout()
        '
        'pnlStepDescription
        '
        Me.pnlStepDescription.Name = "pnlStepDescription"
        '
        'lblStepDescription
        '
        Me.lblStepDescription.Location = New System.Drawing.Point(24, 0)
        Me.lblStepDescription.Name = "lblStepDescription"
        '
        'pbxBulb
        '
        Me.BulbPicture.Image = CType(resources.GetObject("pbxBulb.Image"), System.Drawing.Image)
        Me.BulbPicture.Location = New System.Drawing.Point(8, -1)
        Me.BulbPicture.Name = "pbxBulb"
        Me.BulbPicture.Size = New System.Drawing.Size(16, 16)
        Me.BulbPicture.TabIndex = 26
        Me.BulbPicture.TabStop = False
        '
        'AddPanelWizardBaseStep
        '
        Me.Controls.Add(Me.BulbPicture)
        Me.Name = "AddPanelWizardBaseStep"
        Me.Controls.SetChildIndex(Me.pnlStepDescription, 0)
        Me.Controls.SetChildIndex(Me.BulbPicture, 0)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
End Namespace
