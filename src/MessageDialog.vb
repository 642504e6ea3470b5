' Builds the dialog's controls, then routes clicks on _messageLink to MessageLink_LinkClicked,
' which works only after InitializeComponent creates that link.
Partial Friend Class MessageDialog

    Friend Sub New()
        InitializeComponent()
        AddHandler _messageLink.LinkClicked, AddressOf MessageLink_LinkClicked
    End Sub

End Class
