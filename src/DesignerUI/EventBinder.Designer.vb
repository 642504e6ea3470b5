Namespace DesignerUI
Partial Class EventBinder

#Region "Windows Form Designer generated code"

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Not (components Is Nothing) Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents pnlHeader As System.Windows.Forms.Panel
    Friend WithEvents usrInfoHeaderInfoTip As InfoTip
    Friend WithEvents lblInfoHeader As System.Windows.Forms.Label
    Friend WithEvents pnlEventBindings As System.Windows.Forms.Panel
    Friend WithEvents dgridEventBindings As System.Windows.Forms.DataGrid
    Friend WithEvents pnlFooter As System.Windows.Forms.Panel
    Friend WithEvents usrInfoFooterInfoTip As InfoTip
    Friend WithEvents lblInfoFooter As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pnlHeader = New System.Windows.Forms.Panel()
        Me.usrInfoHeaderInfoTip = New InfoTip()
        Me.lblInfoHeader = New System.Windows.Forms.Label()
        Me.pnlEventBindings = New System.Windows.Forms.Panel()
        Me.dgridEventBindings = New System.Windows.Forms.DataGrid()
        Me.pnlFooter = New System.Windows.Forms.Panel()
        Me.usrInfoFooterInfoTip = New InfoTip()
        Me.lblInfoFooter = New System.Windows.Forms.Label()
        Me.pnlHeader.SuspendLayout()
        Me.pnlEventBindings.SuspendLayout()
        CType(Me.dgridEventBindings, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlFooter.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlHeader
        '
        Me.pnlHeader.BackColor = System.Drawing.SystemColors.Control
        Me.pnlHeader.Controls.Add(Me.usrInfoHeaderInfoTip)
        Me.pnlHeader.Controls.Add(Me.lblInfoHeader)
        Me.pnlHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlHeader.Location = New System.Drawing.Point(0, 0)
        Me.pnlHeader.Name = "pnlHeader"
        Me.pnlHeader.Size = New System.Drawing.Size(600, 32)
        Me.pnlHeader.TabIndex = 2
        '
        'usrInfoHeaderInfoTip
        '
        Me.usrInfoHeaderInfoTip.AutomaticDelay = 500
        Me.usrInfoHeaderInfoTip.AutoPopDelay = 5000
        Me.usrInfoHeaderInfoTip.InfoText = "Event ""producers"" (such as buttons) generate events, and " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "event ""consumers"" (su" & _
            "ch as table controls) act on them.  " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "For example, synchronization betwe" & _
            "en a table and a " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "pagination control is achieved by ""hooking up"" e" & _
            "vent " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "producers within the pagination control (e.g. the Next Page " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "and" & _
            " Previous Page buttons) with the table control with which " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "they're associated."
        Me.usrInfoHeaderInfoTip.InitialDelay = 500
        Me.usrInfoHeaderInfoTip.Location = New System.Drawing.Point(576, 8)
        Me.usrInfoHeaderInfoTip.Name = "usrInfoHeaderInfoTip"
        Me.usrInfoHeaderInfoTip.Size = New System.Drawing.Size(16, 16)
        Me.usrInfoHeaderInfoTip.TabIndex = 1
        '
        'lblInfoHeader
        '
        Me.lblInfoHeader.AutoSize = True
        Me.lblInfoHeader.Location = New System.Drawing.Point(8, 8)
        Me.lblInfoHeader.Name = "lblInfoHeader"
        Me.lblInfoHeader.Size = New System.Drawing.Size(485, 16)
        Me.lblInfoHeader.TabIndex = 0
        Me.lblInfoHeader.Text = "Event bindings provide a mechanism by which controls on a page communicate with e" & _
            "ach other."
        '
        'pnlEventBindings
        '
        Me.pnlEventBindings.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.pnlEventBindings.Controls.Add(Me.dgridEventBindings)
        Me.pnlEventBindings.DockPadding.Left = 8
        Me.pnlEventBindings.DockPadding.Right = 8
        Me.pnlEventBindings.Location = New System.Drawing.Point(0, 32)
        Me.pnlEventBindings.Name = "pnlEventBindings"
        Me.pnlEventBindings.Size = New System.Drawing.Size(600, 320)
        Me.pnlEventBindings.TabIndex = 6
        '
        'dgridEventBindings
        '
        Me.dgridEventBindings.BackgroundColor = System.Drawing.SystemColors.Control
        Me.dgridEventBindings.CaptionVisible = False
        Me.dgridEventBindings.DataMember = ""
        Me.dgridEventBindings.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgridEventBindings.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.dgridEventBindings.Location = New System.Drawing.Point(8, 0)
        Me.dgridEventBindings.Name = "dgridEventBindings"
        Me.dgridEventBindings.PreferredColumnWidth = 150
        Me.dgridEventBindings.Size = New System.Drawing.Size(584, 320)
        Me.dgridEventBindings.TabIndex = 0
        '
        'pnlFooter
        '
        Me.pnlFooter.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.pnlFooter.BackColor = System.Drawing.SystemColors.Control
        Me.pnlFooter.Controls.Add(Me.usrInfoFooterInfoTip)
        Me.pnlFooter.Controls.Add(Me.lblInfoFooter)
        Me.pnlFooter.Location = New System.Drawing.Point(0, 352)
        Me.pnlFooter.Name = "pnlFooter"
        Me.pnlFooter.Size = New System.Drawing.Size(600, 32)
        Me.pnlFooter.TabIndex = 3
        '
        'usrInfoFooterInfoTip
        '
        Me.usrInfoFooterInfoTip.AutomaticDelay = 500
        Me.usrInfoFooterInfoTip.AutoPopDelay = 5000
        Me.usrInfoFooterInfoTip.InfoText = "To add: Begin editing any cell in the bottom row." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "To delete: Click in the row he" & _
            "ader(s), then press the Delete key." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "To delete multiple: Shift-Click or Cntrl-C" & _
            "lick in the rows' headers, then press the Delete key." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "To sort: Click in a co" & _
            "lumn header." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "To navigate: Use the standard key combinations (arrows, Tab, Shi" & _
            "ft-Tab, etc.)."
        Me.usrInfoFooterInfoTip.InitialDelay = 500
        Me.usrInfoFooterInfoTip.Location = New System.Drawing.Point(472, 8)
        Me.usrInfoFooterInfoTip.Name = "usrInfoFooterInfoTip"
        Me.usrInfoFooterInfoTip.Size = New System.Drawing.Size(16, 16)
        Me.usrInfoFooterInfoTip.TabIndex = 1
        '
        'lblInfoFooter
        '
        Me.lblInfoFooter.AutoSize = True
        Me.lblInfoFooter.Location = New System.Drawing.Point(16, 8)
        Me.lblInfoFooter.Name = "lblInfoFooter"
        Me.lblInfoFooter.Size = New System.Drawing.Size(323, 16)
        Me.lblInfoFooter.TabIndex = 0
        Me.lblInfoFooter.Text = "To delete: Click in the row header(s), then press the Delete key."
        '
        'EventBinder
        '
        Me.Controls.Add(Me.pnlEventBindings)
        Me.Controls.Add(Me.pnlHeader)
        Me.Controls.Add(Me.pnlFooter)
        Me.Name = "EventBinder"
        Me.Size = New System.Drawing.Size(600, 384)
        Me.pnlHeader.ResumeLayout(False)
        Me.pnlEventBindings.ResumeLayout(False)
        CType(Me.dgridEventBindings, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlFooter.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
End Namespace
