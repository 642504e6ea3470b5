Namespace DesignerUI.FieldEditor
Partial Friend Class WhereClauseEditor
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents WhereClauseTextLabel As System.Windows.Forms.Label
    Friend WithEvents DeleteButtonControl As System.Windows.Forms.Button
    Friend WithEvents EditButtonControl As System.Windows.Forms.Button

    Friend WithEvents LeftPanelControl As System.Windows.Forms.Panel
    Friend WithEvents RightPanelControl As System.Windows.Forms.Panel

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (Components Is Nothing) Then
                Components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend Components As System.ComponentModel.IContainer

End Class
End Namespace
