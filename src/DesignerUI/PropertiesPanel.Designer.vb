Option Strict On
Option Explicit On

#Region " Imports "

Imports System.ComponentModel

#End Region

Namespace DesignerUI
Partial Friend Class PropertiesPanel
    Inherits RefreshableControlBase

    Friend _components As System.ComponentModel.IContainer

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If (Not (Me._components Is Nothing)) Then
                Me._components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents infoHeaderLabel As System.Windows.Forms.Label
    Friend WithEvents nameColumnLabel As System.Windows.Forms.Label
    Friend WithEvents valueColumnLabel As System.Windows.Forms.Label
    Friend WithEvents typeColumnLabel As System.Windows.Forms.Label
    Friend WithEvents propertiesPanel As System.Windows.Forms.Panel
    Friend WithEvents inactivePanel As System.Windows.Forms.Panel
    Friend WithEvents headerPanel As System.Windows.Forms.Panel
    Friend WithEvents infoTip As GalvaVik.DesignerUI.InfoIconControl
    Friend WithEvents NoPropertiesLabel As System.Windows.Forms.Label
    Friend WithEvents UnbindableLabel As System.Windows.Forms.Label
    Friend WithEvents helpLink As System.Windows.Forms.LinkLabel


End Class
End Namespace
