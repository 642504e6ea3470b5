' Runs InitializeComponent, then InitializeControls, turns on form-level key preview and wires the
' close, load and OK handlers.
Namespace DesignerUI.Dialogs
Partial Friend Class ProductionUrlDialog
    Inherits Form

    Friend Sub New()
        InitializeComponent()
        InitializeControls()
        KeyPreview = True

        AddHandler Me.FormClosed, AddressOf ProductionUrlDialog_FormClosed
        AddHandler Me.Load, AddressOf ProductionUrlDialog_Load
        AddHandler OkButton.Click, AddressOf OkButton_Click
    End Sub

End Class
End Namespace
