' Holds the state of an XML text-editing dialog: the edited text, whether the text was modified,
' whether the user confirmed, and a window size shared by every instance.
Option Strict On
Option Explicit On

Imports ActiproSoftware.SyntaxEditor
Namespace DesignerUI.Dialogs
Partial Friend Class XmlEditorDialog
    Friend DialogTextValue As String
    Friend IsModifiedValue As Boolean
    Friend IsConfirmedValue As Boolean
    ''' <summary>
    ''' Because this is Shared, every later instance of the dialog sees any size stored here. The
    ''' fields are Friend while their properties are Private, so code in the same assembly can set
    ''' them directly.
    ''' </summary>
    Friend Shared DialogSizeValue As System.Drawing.Size

    Private Property DialogText() As String
        Get
            Return DialogTextValue
        End Get
        Set(ByVal value As String)
            DialogTextValue = value
        End Set
    End Property

    Private Property IsModified() As Boolean
        Get
            Return IsModifiedValue
        End Get
        Set(ByVal value As Boolean)
            IsModifiedValue = value
        End Set
    End Property

    Private Property IsConfirmed() As Boolean
        Get
            Return IsConfirmedValue
        End Get
        Set(ByVal value As Boolean)
            IsConfirmedValue = value
        End Set
    End Property

    Private Shared Property DialogSize() As System.Drawing.Size
        Get
            Return DialogSizeValue
        End Get
        Set(ByVal value As System.Drawing.Size)
            DialogSizeValue = value
        End Set
    End Property

End Class
End Namespace
