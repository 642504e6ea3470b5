Imports System.Security.Cryptography

Friend Class StringEncryptor

#Region "Initialization"
    ' DES, RC2, or Rijndael
    Friend Sub New(ByVal NetSelected As CryptoAlgorithm)
        ' The array starts at thirty-two bytes; GetLegalKey trims it to the algorithm's block size
        ' before each use, so it is shared state that changes on the first call.
        InitVector = New Byte(31) {0, 0, 0, 0, _
                                   0, 0, 0, 0, _
                                   0, 0, 0, 0, _
                                   0, 0, 0, 0, _
                                   0, 0, 0, 0, _
                                   0, 0, 0, 0, _
                                   0, 0, 0, 0, _
                                   0, 0, 0, 0}

        ' There is no Case Else, so a value outside the enum leaves Algorithm as Nothing and later
        ' Encrypt or Decrypt calls throw.
        Select Case NetSelected
            Case CryptoAlgorithm.Des
                Algorithm = New DESCryptoServiceProvider
            Case CryptoAlgorithm.Rc2
                Algorithm = New RC2CryptoServiceProvider
            Case CryptoAlgorithm.Rijndael
                Algorithm = New RijndaelManaged
        End Select

    End Sub

    Friend Sub New(ByVal ServiceProvider As SymmetricAlgorithm)
        InitVector = New Byte(31) {0, 0, 0, 0, _
                                   0, 0, 0, 0, _
                                   0, 0, 0, 0, _
                                   0, 0, 0, 0, _
                                   0, 0, 0, 0, _
                                   0, 0, 0, 0, _
                                   0, 0, 0, 0, _
                                   0, 0, 0, 0}
        Algorithm = ServiceProvider
    End Sub

#End Region

#Region "Methods"

    ''' <summary>
    ''' Fits the key string to the first legal key size range: keySize is MaxSize / 8 bytes, a
    ''' longer key is cut to that length and a shorter one is padded with 'X'. With RijndaelManaged
    ''' MaxSize is 256, so a 10-character key becomes 32 characters; with DES it is 64, giving 8.
    ''' </summary>
    Private Function GetLegalKey(ByVal key As String) As Byte()
        Dim keySize As Integer
        Dim sTemp As String
        If Algorithm.LegalKeySizes.Length > 0 Then
            Dim maxSize As Integer = Algorithm.LegalKeySizes(0).MaxSize
            keySize = CInt(maxSize / 8)
            If key.Length * 8 > maxSize Then
                sTemp = key.Substring(0, keySize)
            Else
                Dim minSize As Integer = Algorithm.LegalKeySizes(0).MinSize
                While key.Length * 8 > minSize
                    minSize = minSize + Algorithm.LegalKeySizes(0).SkipSize
                End While
                sTemp = key.PadRight(keySize, "X"c)
            End If
        Else
            sTemp = key
        End If
        ' The IV is also resized here, to BlockSize / 8 bytes, which is 16 for RijndaelManaged's
        ' default 128-bit block and 8 for DES.
        If Algorithm.LegalBlockSizes.Length > 0 Then
            Dim blockMax As Integer = Algorithm.LegalBlockSizes(0).MaxSize
            keySize = CInt(blockMax / 8)
            ReDim Preserve InitVector(CInt(Algorithm.BlockSize / 8) - 1)
            If sTemp.Length * 8 > blockMax Then
                ReDim Preserve InitVector(keySize - 1)
            End If
        End If
        ' ASCII encoding turns any non-ASCII character into '?', so such keys lose information.
        Return System.Text.Encoding.ASCII.GetBytes(sTemp)
    End Function

    ''' <summary>
    ''' Encrypt and Decrypt must be given the same key and the same url flag for the round trip to
    ''' return the original text.
    ''' </summary>
    Friend Function Encrypt(ByVal source As String, ByVal key As String, Optional ByVal urlEncode As Boolean = True) As String
        If urlEncode Then
            ' URL-encoding first turns non-ASCII characters into %XX sequences, so the ASCII
            ' conversion below loses nothing.
            source = System.Web.HttpUtility.UrlEncode(source)
        End If
        Dim bytIn As Byte() = System.Text.Encoding.ASCII.GetBytes(source)
        Dim bytOut As Byte()
        Dim cs As CryptoStream
        Dim encrypto As ICryptoTransform
        Dim ms As New IO.MemoryStream()
        ' The key must be fitted before the IV is assigned, because GetLegalKey is what resizes
        ' InitVector to a length the algorithm accepts.
        Algorithm.Key = GetLegalKey(key)
        Algorithm.IV = InitVector
        encrypto = Algorithm.CreateEncryptor()
        cs = New CryptoStream(ms, encrypto, CryptoStreamMode.Write)
        cs.Write(bytIn, 0, bytIn.Length)
        ' FlushFinalBlock writes the padded last block; without it the output would be short.
        cs.FlushFinalBlock()
        cs.Close()
        bytOut = ms.ToArray()
        ms.Close()
        Return Convert.ToBase64String(bytOut)
    End Function

    Friend Function Decrypt(ByVal source As String, ByVal key As String, Optional ByVal urlDecode As Boolean = True) As String
        ' Invalid Base64 throws here, before the Try below.
        Dim bytIn As Byte() = Convert.FromBase64String(source)
        Dim bytKey, bytOut As Byte()
        Dim cs As CryptoStream
        Dim decrypto As ICryptoTransform
        Dim ms As New IO.MemoryStream(bytIn)
        bytKey = GetLegalKey(key)
        bytOut = New Byte(bytIn.Length) {}
        Algorithm.Key = bytKey
        Algorithm.IV = InitVector
        decrypto = Algorithm.CreateDecryptor()
        cs = New CryptoStream(ms, decrypto, CryptoStreamMode.Read)
        Dim result As String = Nothing
        ' A wrong key or damaged data makes reading throw; the exception is caught and result
        ' stays Nothing.
        Try
            Dim sr As New IO.StreamReader(cs)
            result = sr.ReadToEnd()
            sr.Close()
            ms.Close()
            cs.Close()
        Catch ex As Exception
        End Try
        If urlDecode Then
            result = System.Web.HttpUtility.UrlDecode(result)
        End If
        Return result
    End Function

#End Region

#Region "Properties"

    Friend Enum CryptoAlgorithm As Integer
        Des = 0
        Rc2 = 1
        Rijndael = 2
    End Enum
#End Region

#Region "Data Members"
    Friend InitVector As Byte()
    Friend Algorithm As SymmetricAlgorithm


#End Region

End Class
