Option Strict On
Option Explicit On

#Region " Imports "

Imports System.ComponentModel

#End Region

Namespace DesignerUI
Partial Class PropertyBinderRow
    Inherits System.Windows.Forms.UserControl

    Friend _components As IContainer
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If (Not (Me._components Is Nothing)) Then
                Me._components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents nameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents valueTextBox As System.Windows.Forms.TextBox
    Friend WithEvents typeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents deleteButton As System.Windows.Forms.Button

End Class 'PropertyBinderRow
End Namespace
