Namespace DesignerUI

    Partial Class FilterEditor

        'Component overrides dispose to clean up the component list.
        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (ComponentContainer Is Nothing) Then
                    ComponentContainer.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        'Required by the Component Designer
        Friend ComponentContainer As System.ComponentModel.IContainer

#Region " Form controls "

        Friend WithEvents FilterGroupControl As LineEditorControl

        Friend WithEvents FieldComboControl As System.Windows.Forms.ComboBox

        Friend WithEvents TableViewQueryComboControl As System.Windows.Forms.ComboBox

#End Region

#Region " Other controls "

        Friend WithEvents FieldLabelControl As System.Windows.Forms.Label
        Friend WithEvents TableViewQueryLabelControl As System.Windows.Forms.Label

        Friend WithEvents IgnoreTimesCheckControl As System.Windows.Forms.CheckBox

        Friend WithEvents OperatorLabelControl As System.Windows.Forms.Label

        Friend WithEvents OperatorComboControl As System.Windows.Forms.ComboBox

        Friend WithEvents ConsumersListControl As System.Windows.Forms.ListBox

        Friend WithEvents ConsumersLabelControl As System.Windows.Forms.Label
        Friend WithEvents EventNotificationGroupControl As LineEditorControl

#End Region

    End Class

End Namespace
