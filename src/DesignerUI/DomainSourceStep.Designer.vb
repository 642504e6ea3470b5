Namespace DesignerUI

Partial Friend Class DomainSourceStep
    Inherits TSWizards.BaseStep

    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents btnDefault As System.Windows.Forms.Button
    Friend WithEvents cbxStrings As System.Windows.Forms.CheckedListBox
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents btnTestConnection As System.Windows.Forms.Button
    Friend WithEvents InfoTip2 As GalvaVik.DesignerUI.InfoIconControl
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnEdit As System.Windows.Forms.Button
    Friend WithEvents lblCheckedStrings As System.Windows.Forms.Label
    Friend WithEvents csInfoTipRefresh As GalvaVik.DesignerUI.InfoIconControl
    Friend WithEvents cbxAutoPopulate As System.Windows.Forms.CheckBox
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend Components As System.ComponentModel.IContainer

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Components IsNot Nothing Then
            Components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents csTip As GalvaVik.DesignerUI.InfoIconControl
    Friend WithEvents usrInfoTipLogin As GalvaVik.DesignerUI.InfoIconControl
    Friend WithEvents errProvider As System.Windows.Forms.ErrorProvider


    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Components = New System.ComponentModel.Container()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.btnDefault = New System.Windows.Forms.Button()
        Me.cbxStrings = New System.Windows.Forms.CheckedListBox()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.Components)
        Me.btnTestConnection = New System.Windows.Forms.Button()
        Me.InfoTip2 = New GalvaVik.DesignerUI.InfoIconControl()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnEdit = New System.Windows.Forms.Button()
        Me.lblCheckedStrings = New System.Windows.Forms.Label()
        Me.csInfoTipRefresh = New GalvaVik.DesignerUI.InfoIconControl()
        Me.cbxAutoPopulate = New System.Windows.Forms.CheckBox()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.csTip = New GalvaVik.DesignerUI.InfoIconControl()
        Me.usrInfoTipLogin = New GalvaVik.DesignerUI.InfoIconControl()
        Me.errProvider = New System.Windows.Forms.ErrorProvider(Me.Components)
        Me.SuspendLayout()
        '
        'btnRefresh
        '
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Location = New System.Drawing.Point(8, 8)
        Me.btnRefresh.Size = New System.Drawing.Size(90, 24)
        Me.btnRefresh.TabIndex = 0
        Me.btnRefresh.Text = "Refresh"
        Me.Controls.Add(Me.btnRefresh)
        '
        'btnDefault
        '
        Me.btnDefault.Name = "btnDefault"
        Me.btnDefault.Location = New System.Drawing.Point(8, 38)
        Me.btnDefault.Size = New System.Drawing.Size(90, 24)
        Me.btnDefault.TabIndex = 1
        Me.btnDefault.Text = "Default"
        Me.Controls.Add(Me.btnDefault)
        '
        'cbxStrings
        '
        Me.cbxStrings.Name = "cbxStrings"
        Me.cbxStrings.Location = New System.Drawing.Point(8, 68)
        Me.cbxStrings.Size = New System.Drawing.Size(320, 96)
        Me.cbxStrings.TabIndex = 2
        Me.Controls.Add(Me.cbxStrings)
        '
        'btnAdd
        '
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Location = New System.Drawing.Point(8, 170)
        Me.btnAdd.Size = New System.Drawing.Size(90, 24)
        Me.btnAdd.TabIndex = 3
        Me.btnAdd.Text = "Add"
        Me.Controls.Add(Me.btnAdd)
        '
        'btnTestConnection
        '
        Me.btnTestConnection.Name = "btnTestConnection"
        Me.btnTestConnection.Location = New System.Drawing.Point(8, 200)
        Me.btnTestConnection.Size = New System.Drawing.Size(90, 24)
        Me.btnTestConnection.TabIndex = 4
        Me.btnTestConnection.Text = "Test Connection"
        Me.Controls.Add(Me.btnTestConnection)
        '
        'InfoTip2
        '
        Me.InfoTip2.Name = "InfoTip2"
        Me.InfoTip2.Location = New System.Drawing.Point(8, 230)
        Me.InfoTip2.Size = New System.Drawing.Size(16, 16)
        Me.InfoTip2.TabIndex = 5
        Me.Controls.Add(Me.InfoTip2)
        '
        'Label1
        '
        Me.Label1.Name = "Label1"
        Me.Label1.Location = New System.Drawing.Point(8, 252)
        Me.Label1.Size = New System.Drawing.Size(320, 20)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Label1"
        Me.Controls.Add(Me.Label1)
        '
        'btnEdit
        '
        Me.btnEdit.Name = "btnEdit"
        Me.btnEdit.Location = New System.Drawing.Point(8, 278)
        Me.btnEdit.Size = New System.Drawing.Size(90, 24)
        Me.btnEdit.TabIndex = 7
        Me.btnEdit.Text = "Edit"
        Me.Controls.Add(Me.btnEdit)
        '
        'lblCheckedStrings
        '
        Me.lblCheckedStrings.Name = "lblCheckedStrings"
        Me.lblCheckedStrings.Location = New System.Drawing.Point(8, 308)
        Me.lblCheckedStrings.Size = New System.Drawing.Size(320, 20)
        Me.lblCheckedStrings.TabIndex = 8
        Me.lblCheckedStrings.Text = "Checked Strings"
        Me.Controls.Add(Me.lblCheckedStrings)
        '
        'csInfoTipRefresh
        '
        Me.csInfoTipRefresh.Name = "csInfoTipRefresh"
        Me.csInfoTipRefresh.Location = New System.Drawing.Point(8, 334)
        Me.csInfoTipRefresh.Size = New System.Drawing.Size(16, 16)
        Me.csInfoTipRefresh.TabIndex = 9
        Me.Controls.Add(Me.csInfoTipRefresh)
        '
        'cbxAutoPopulate
        '
        Me.cbxAutoPopulate.Name = "cbxAutoPopulate"
        Me.cbxAutoPopulate.Location = New System.Drawing.Point(8, 356)
        Me.cbxAutoPopulate.Size = New System.Drawing.Size(320, 20)
        Me.cbxAutoPopulate.TabIndex = 10
        Me.cbxAutoPopulate.Text = "Auto Populate"
        Me.Controls.Add(Me.cbxAutoPopulate)
        '
        'btnDelete
        '
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Location = New System.Drawing.Point(8, 382)
        Me.btnDelete.Size = New System.Drawing.Size(90, 24)
        Me.btnDelete.TabIndex = 11
        Me.btnDelete.Text = "Delete"
        Me.Controls.Add(Me.btnDelete)
        '
        'csTip
        '
        Me.csTip.Name = "csTip"
        Me.csTip.Location = New System.Drawing.Point(8, 412)
        Me.csTip.Size = New System.Drawing.Size(16, 16)
        Me.csTip.TabIndex = 12
        Me.Controls.Add(Me.csTip)
        '
        'usrInfoTipLogin
        '
        Me.usrInfoTipLogin.Name = "usrInfoTipLogin"
        Me.usrInfoTipLogin.Location = New System.Drawing.Point(8, 434)
        Me.usrInfoTipLogin.Size = New System.Drawing.Size(16, 16)
        Me.usrInfoTipLogin.TabIndex = 13
        Me.Controls.Add(Me.usrInfoTipLogin)
        '
        'DomainSourceStep
        '
        Me.AutoScroll = True
        Me.Size = New System.Drawing.Size(480, 464)
        Me.Name = "DomainSourceStep"
        Me.ResumeLayout(False)
    End Sub
End Class

End Namespace
