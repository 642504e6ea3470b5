Namespace DesignerUI
Partial Class DesignWorkspace

    Friend Components As System.ComponentModel.IContainer

    Friend WithEvents TabBarControl As Crownwood.DotNetMagic.Controls.TabControl
    Friend WithEvents StartPageTab As Crownwood.DotNetMagic.Controls.TabPage
    Friend WithEvents DesignAndPreviewTab As Crownwood.DotNetMagic.Controls.TabPage
    Friend WithEvents LayoutSourceTab As Crownwood.DotNetMagic.Controls.TabPage
    Friend WithEvents CodeTelescopeTab As Crownwood.DotNetMagic.Controls.TabPage
    Friend WithEvents TabImageList As System.Windows.Forms.ImageList
    Friend WithEvents WorkAreaHost As ApplicationWorkAreaControl
    Friend WithEvents ClassPageTab As Crownwood.DotNetMagic.Controls.TabPage
    Friend WithEvents ClassControlTab As Crownwood.DotNetMagic.Controls.TabPage

End Class
End Namespace
