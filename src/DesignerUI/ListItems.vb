Namespace DesignerUI

    ''' <summary>
    ''' A combo box entry: the code value it stands for and the text shown for it.
    ''' </summary>
    Friend Class ComboItem

        Friend ReadOnly Value As String
        Friend ReadOnly Text As String

        Friend Sub New(ByVal value As String, ByVal text As String)
            Me.Value = value
            Me.Text = text
        End Sub

        Public Overrides Function ToString() As String
            Return Text
        End Function

    End Class

    ''' <summary>
    ''' A drop-down list entry: the text shown (e.g. "starts with") and the value stored for it
    ''' (e.g. "Starts_With").
    ''' </summary>
    Friend Class DropDownListItemProperties

        Friend ReadOnly Text As String
        Friend ReadOnly Value As String

        Friend Sub New(ByVal text As String, ByVal value As String)
            Me.Text = text
            Me.Value = value
        End Sub

        Public Overrides Function ToString() As String
            Return Text
        End Function

    End Class

    ''' <summary>
    ''' One address of an e-mail address box.
    ''' </summary>
    Friend Class EmailAddress

        Private ReadOnly _address As String

        Friend Sub New(ByVal address As String)
            _address = If(address, "")
        End Sub

        Friend Function GetAddress() As String
            Return _address
        End Function

        ''' <summary>
        ''' The address as it is written into a link (the caller URL-encodes the joined list).
        ''' </summary>
        Friend Function GetAddressURL() As String
            Return _address.Trim()
        End Function

        Public Overrides Function ToString() As String
            Return _address
        End Function

    End Class

    ''' <summary>
    ''' Where one address stands in the text of an address box: StartIndex is 1-based, as InStr
    ''' gives it (0 when the address was not found), and Length its number of characters.
    ''' </summary>
    Friend Class AddressSegment

        Friend StartIndex As Integer
        Friend Length As Integer

        ''' <summary>
        ''' True when a 0-based caret position lies on the segment: before its first character,
        ''' inside it, or just after its last character. A segment not found holds no position.
        ''' </summary>
        Friend Function IsInPos(ByVal position As Integer) As Boolean
            If StartIndex <= 0 Then Return False
            Return position >= StartIndex - 1 AndAlso position <= StartIndex - 1 + Length
        End Function

    End Class

End Namespace
