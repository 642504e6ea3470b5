Namespace DesignerUI

    ''' <summary>
    ''' A text box for whole numbers: only digits can be typed or pasted into it, so its Text always
    ''' parses as a non-negative Integer unless it is empty or too long.
    ''' </summary>
    Friend Class IntegerTextBox
        Inherits Global.NumericTextBox

    End Class

End Namespace
