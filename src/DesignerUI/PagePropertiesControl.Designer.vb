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

End Class
End Namespace
