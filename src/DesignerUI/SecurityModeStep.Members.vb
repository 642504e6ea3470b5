Namespace DesignerUI
Partial Friend Class SecurityModeStep

    ''' <summary>
    ''' WithEvents lets the class's Handles clauses follow any label assigned here.
    ''' </summary>
    Friend WithEvents lblInstructions As System.Windows.Forms.Label

End Class
End Namespace
