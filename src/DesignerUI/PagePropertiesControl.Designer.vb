Namespace DesignerUI
Partial Friend Class PagePropertiesControl
    Inherits System.Windows.Forms.UserControl

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then

            Dim typeName As String = Me.GetType().ToString()
            HandlerRegistry.Unregister(typeName)
            If (Not (_designContainer Is Nothing)) Then
                _designContainer.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Friend _designContainer As System.ComponentModel.IContainer

    Friend WithEvents _tabController As Global.GalvaVik.DesignerUI.TabPageHost
    Friend WithEvents _generalTabPage As Crownwood.DotNetMagic.Controls.TabPage
    Friend WithEvents _pagePropertiesPanel As System.Windows.Forms.Panel
    Friend WithEvents _tabImageList As System.Windows.Forms.ImageList


    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me._designContainer = New System.ComponentModel.Container()
        Me._generalTabPage = New Crownwood.DotNetMagic.Controls.TabPage()
        Me._pagePropertiesPanel = New System.Windows.Forms.Panel()
        Me._tabImageList = New System.Windows.Forms.ImageList(Me._designContainer)
        Me.SuspendLayout()
        '
        '_generalTabPage
        '
        Me._generalTabPage.Name = "_generalTabPage"
        Me._generalTabPage.Location = New System.Drawing.Point(8, 8)
        Me._generalTabPage.Size = New System.Drawing.Size(320, 96)
        Me._generalTabPage.TabIndex = 0
        Me._generalTabPage.Text = "General Tab Page"
        Me.Controls.Add(Me._generalTabPage)
        '
        '_pagePropertiesPanel
        '
        Me._pagePropertiesPanel.Name = "_pagePropertiesPanel"
        Me._pagePropertiesPanel.Location = New System.Drawing.Point(8, 110)
        Me._pagePropertiesPanel.Size = New System.Drawing.Size(320, 96)
        Me._pagePropertiesPanel.TabIndex = 1
        Me.Controls.Add(Me._pagePropertiesPanel)
        '
        'PagePropertiesControl
        '
        Me._tabController = New Global.GalvaVik.DesignerUI.TabPageHost()
        Me._tabController.Name = "_tabController"
        Me._tabController.Location = New System.Drawing.Point(8, 212)
        Me._tabController.Size = New System.Drawing.Size(320, 96)
        Me.Controls.Add(Me._tabController)
        Me.AutoScroll = True
        Me.Size = New System.Drawing.Size(480, 220)
        Me.Name = "PagePropertiesControl"
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
