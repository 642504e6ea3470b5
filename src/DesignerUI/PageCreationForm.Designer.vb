Imports System.ComponentModel
Namespace DesignerUI
  Partial Class PageCreationForm
    Inherits PageCreationBaseStep

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ProEditionImage As InfoIconControl
    Friend WithEvents TemplatesSelection As System.Windows.Forms.Panel
    Friend WithEvents EnterpriseEditionImage As InfoIconControl
    Friend WithEvents MainPanel As System.Windows.Forms.Panel
    Friend WithEvents TreeSplitter As System.Windows.Forms.Splitter
    Friend WithEvents ToggleTreeButton As System.Windows.Forms.Button
    Friend WithEvents TreePanel As System.Windows.Forms.Panel
    Friend WithEvents PageCreationTree As System.Windows.Forms.TreeView
    Friend TreeImages As System.Windows.Forms.ImageList
    Friend WithEvents FreeEditionImage As InfoIconControl

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
      If disposing Then
        If Not (Me.components Is Nothing) Then
          Me.components.Dispose()
        End If
      End If
      MyBase.Dispose(disposing)
    End Sub


  End Class
End Namespace
