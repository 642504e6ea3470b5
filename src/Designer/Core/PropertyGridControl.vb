Namespace Designer

    ''' <summary>The property sheet of the option dialogs: a WinForms property grid.</summary>
    Friend Class PropertyGridControl
        Inherits System.Windows.Forms.PropertyGrid
    End Class

End Namespace
