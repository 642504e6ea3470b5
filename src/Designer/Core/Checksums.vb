Imports System.Security.Cryptography
Imports System.Text

Namespace Designer

    ''' <summary>
    ''' Checksums that tell whether generated text was changed, and the label clean-up of menu
    ''' items.
    ''' </summary>
    Friend Class Checksums

        ''' <summary>The MD5 of the text (UTF-8) in hexadecimal; equal texts give equal checksums.</summary>
        Friend Shared Function GetChecksum(ByVal text As String) As String
            Using md5 As MD5 = MD5.Create()
                Dim hash() As Byte = md5.ComputeHash(Encoding.UTF8.GetBytes(If(text, "")))
                Dim sb As New StringBuilder(hash.Length * 2)
                For Each b As Byte In hash
                    sb.Append(b.ToString("x2"))
                Next
                Return sb.ToString()
            End Using
        End Function

        ''' <summary>Puts spaces between the words of a label ("ShowOrders" becomes "Show Orders").</summary>
        Friend Shared Sub ProcessLabelForSpace(ByRef label As String)
            label = NameFormatter.ToDisplayName(label)
        End Sub

        ''' <summary>
        ''' The folder the pages of a table go in: the table's name made fit for a file name
        ''' ("Order Details" gives "Order_Details").
        ''' </summary>
        Friend Shared Function GetTableDirectoryName(ByVal table As Schema.TableDefinition2) As String
            Return NameFormatter.ToFileName(table.GetTableName())
        End Function

    End Class

End Namespace
