Namespace DesignerUI

    ''' <summary>
    ''' Picks the text a button shows, typed in or chosen from its list. Raises
    ''' DisplayListValuesChanged each time the picked text changes.
    ''' </summary>
    Friend Class ButtonTextPickerControl
        Inherits System.Windows.Forms.ComboBox

        Friend Event DisplayListValuesChanged As EventHandler

        Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
            MyBase.OnTextChanged(e)
            RaiseEvent DisplayListValuesChanged(Me, e)
        End Sub

    End Class
End Namespace
