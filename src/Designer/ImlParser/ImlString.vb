#Region " Imports "

Imports System
Imports GalvaVik.Designer.ImlParser
Imports Microsoft.VisualBasic

#End Region

Namespace Designer.ImlParser
Friend Class ImlString

    ''' <summary> 
    ''' Constructs a new ImlString with the given value. 
    ''' </summary> 
    Public Sub New(ByVal imlContent As String)
        If IsNothing(imlContent) Then
            Throw New System.ArgumentNullException("imlContent")
        End If

        Me._Value = imlContent
        Me._Length = Me._Value.Length
        Me._Chars = Me._Value.ToCharArray()
    End Sub

#Region " Read-Only Properties " ''''''''''''''''''''''''''''''''''''''''''''''

    ''' <summary> 
    ''' The Iml content being parsed. 
    ''' </summary> 
    Public ReadOnly Property Value() As String
        Get
            Return Me._Value
        End Get
    End Property

    ''' <summary> 
    ''' The length of the Iml content being parsed. 
    ''' </summary> 
    Public ReadOnly Property Length() As Integer
        Get
            Return Me._Length
        End Get
    End Property

    ''' <summary> 
    ''' An array of characters that for the IML content being parsed. 
    ''' </summary> 
    Public ReadOnly Property Chars() As Char()
        Get
            Return Me._Chars
        End Get
    End Property

#End Region '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

#Region " Other Public Methods " '''''''''''''''''''''''''''''''''''''''''''''

    ''' <summary> 
    ''' Returns the index of the start of the next Iml tag or close tag in the content. Expects 
    ''' startIndex to be equal to the end of the last tag or less than 0 if no other tags are expected. 
    ''' </summary> 
    ''' <param name="startIndex">Must be less than or equal to the length of content.</param> 
    ''' <returns>The index or -1 if no tag was found.</returns> 
    Public Function IndexOfNextImlTagPrefix(ByVal startIndex As Integer) As Integer

        Dim index As Integer = startIndex
        Do While index >= 0
            index = Me.Value.IndexOf("<"c, index)

            If index < 0 Then
                ' < was never found. 
                Return -1
            ElseIf index + 7 >= Me.Length Then
                Return -1
            End If

            Select Case (Me._Chars(index + 1))

                Case "/"c
                    ' close tag 

                    Select Case (Me._Chars(index + 5))
                        Case ":"c
                            Select Case (Me._Chars(index + 3))
                                Case "E"c, "e"c
                                    Select Case (Me._Chars(index + 4))
                                        Case "N"c, "n"c
                                            ' its a close iml tag </GEN: 
                                            If Me._Chars(index + 2) = "G"c OrElse Me._Chars(index + 2) = "g"c Then Return index
                                    End Select
                            End Select
                    End Select


                Case "G"c, "g"c
                    Select Case (Me._Chars(index + 4))
                        Case ":"c
                            Select Case (Me._Chars(index + 2))
                                Case "E"c, "e"c
                                    Select Case (Me._Chars(index + 3))
                                        Case "N"c, "n"c
                                            ' its an iml start tag <GEN: 
                                            Return index
                                    End Select
                            End Select
                    End Select

            End Select

            index = index + 1
        Loop

        Return -1
    End Function

    ''' <summary> 
    ''' Expects the imlTagIndex to be at a "&lt;". Returns the index of the end of the tag. 
    ''' </summary> 
    ''' <param name="imlTagIndex">The index of the '&lt;' character in the Iml tag.</param> 
    ''' <returns>The index of the end of the tag, the '&gt;' char or less than 0 if no tag terminator was 
    ''' found.</returns> 
    Public Function IndexOfEndOfImlTag(ByVal imlTagIndex As Integer) As Integer
        '' all Iml tags should be at least <?:EnD> 
        Return Me.Value.IndexOf(">"c, imlTagIndex + 6)
    End Function

    ''' <summary> 
    ''' Returns the index of the imlTag type, immediately following the open-tag &lt;. This result 
    ''' is then passed into the IndexOfEndOfImlTag method. 
    ''' </summary> 
    ''' <param name="imlTagIndex">Index of the iml tag.</param> 
    ''' <returns>Index of the imlTag type, immediately following the open-tag &lt;.</returns> 
    Private Function IndexOfImlTagType(ByVal imlTagIndex As Integer) As Integer
        If Me.IsImlStartTag(imlTagIndex) Then
            ' <?: 
            Return imlTagIndex + 5
        Else
            ' </?: 
            Return imlTagIndex + 6
        End If
    End Function

    ''' <summary> 
    ''' Returns the index of the end of the imlTag type, immediately preceding the white-space, 
    ''' close-tag &gt; or closer + close-tage /&gt;.  This result is then passed into the 
    ''' IndexOfEndOfImlTag method. 
    ''' </summary> 
    ''' <param name="imlTagTypeIndex">Return value of IndexOfImlTagType().</param> 
    ''' <returns>Index of the end of the imlTag type.</returns> 
    Private Function IndexOfEndOfImlTagType(ByVal imlTagTypeIndex As Integer) As Integer
        Dim endIndex As Integer
        endIndex = imlTagTypeIndex
        Dim value As Char

        Dim result As Integer = -1

        For endIndex = imlTagTypeIndex To (Me.Length - 1)
            value = Me._Chars(endIndex)

            If Char.IsWhiteSpace(value) OrElse ">"c = value OrElse "/"c = value Then
                result = endIndex - 1
                Exit For
            End If
        Next

        Return result
    End Function

    ''' <summary> 
    ''' Expects the imlTagIndex to be at a "&lt;". Returns true if the Iml tag at the current position 
    ''' is a start tag. 
    ''' </summary> 
    ''' <param name="imlTagIndex">The index of the '&lt;' character in the Iml tag.</param> 
    ''' <returns>True if this is a start tag.</returns> 
    Public Function IsImlStartTag(ByVal imlTagIndex As Integer) As Boolean
        Return Me._Chars(imlTagIndex + 1) <> "/"c
    End Function

    ''' <summary> 
    ''' Expects the imlTagIndex to be at a "&lt;". Returns true if the start tag closes itself. 
    ''' </summary> 
    ''' <param name="imlTagIndex">The index of the '&lt;' character in the Iml tag.</param> 
    ''' <returns>True if the tag ends with "/&gt;".</returns> 
    Public Function IsImlSelfClosingStartTag(ByVal imlTagIndex As Integer, _
     ByVal imlTagLength As Integer) As Boolean
        Return Me._Chars(imlTagIndex + imlTagLength - 2) = "/"c
    End Function

    ''' <summary> 
    ''' Gets whether the iml tag is a Iml comment. 
    ''' </summary> 
    ''' <param name="imlTagIndex">The index of the Iml or close Iml tag.</param> 
    ''' <returns>True if Iml tag is a Iml comment.</returns> 
    Public Function IsImlCommentTag(ByVal imlTagIndex As Integer) As Boolean
        Dim index As Integer = Me.IndexOfImlTagType(imlTagIndex)
        If (index + 1 >= Me.Length) Then
            ' There are not enough spaces in the content left to be a comment. Let's quit! 
            Return False
        End If

        Select Case (Me._Chars(index))

            Case "C"c, "c"c
                Select Case (Me._Chars(index + 1))

                    Case ">"c
                        ' Its a blank tag. 
                        Return True
                    Case "O"c, "o"c
                        If (index + 7 >= Me.Length) Then ' 7 is the length from "o" to ">" 
                            ' There are not enough spaces in the content left to be a comment. 
                            Return False
                        End If
                        ' Go check for a ">" or a white space just to be sure. 
                        Select Case (Me._Chars(index + 7))
                            Case ">"c
                                ' This is ok, continue... 
                            Case Else
                                If Not Char.IsWhiteSpace(Me._Chars(index + 7)) Then
                                    ' Nope, this can't be a comment, let's return... 
                                    Return False
                                End If
                        End Select


                        ' We may have a comment at this point... 
                        Select Case (Me._Chars(index + 2))
                            Case "M"c, "m"c
                                Select Case (Me._Chars(index + 3))
                                    Case "M"c, "m"c
                                        Select Case (Me._Chars(index + 4))
                                            Case "E"c, "e"c
                                                Select Case (Me._Chars(index + 5))
                                                    Case "N"c, "n"c
                                                        Select Case (Me._Chars(index + 6))
                                                            Case "T"c, "t"c
                                                                Return True
                                                        End Select
                                                End Select
                                        End Select
                                End Select
                        End Select
                    Case Else
                        If Char.IsWhiteSpace(Me._Chars(index + 1)) Then
                            ' Its a blank tag. 
                            Return True
                        End If
                End Select

            Case Else
                ' This is a system tag. Do nothing special. 

        End Select
        Return False
    End Function

    ''' <summary> 
    ''' Given an iml tag index, returns the iml tag type. If no close tag is found, may return 
    ''' an empty string. 
    ''' </summary> 
    ''' <param name="imlTagIndex">The index of the Iml or close Iml tag.</param> 
    ''' <returns>The iml tag's type.</returns> 
    Public Function GetImlTagType(ByVal imlTagIndex As Integer) As String
        Dim start As Integer = Me.IndexOfImlTagType(imlTagIndex)
        Dim last As Integer = Me.IndexOfEndOfImlTagType(start)


        If start <= last Then
            Return Me.Value.Substring(start, last + 1 - start)
        Else
            Return ""
        End If
    End Function

    ''' <summary> 
    ''' Returns a sorted list of attributes for the start tag. 
    ''' </summary> 
    ''' <param name="startIndex">Where to start looking for start tag.</param> 
    ''' <param name="count">Number of chars to check.</param> 
    ''' <returns>SortedList of key/value pairs of attribute names and values.</returns> 
    Public Function GetImlStartTagAttributes(ByVal startIndex As Integer, _
     ByVal count As Integer) As System.Collections.SortedList
        Debug.Assert( _
         startIndex >= 0 AndAlso count > 0 AndAlso startIndex + count <= Me.Length)

        Const DEFAULT_CAPACITY As Integer = 3
        Dim result As System.Collections.SortedList = New System.Collections.SortedList(DEFAULT_CAPACITY)

        Dim endIndex As Integer
        endIndex = startIndex + count - 1

        Dim currentIndex As Integer
        currentIndex = startIndex

        Dim name As String
        Dim value As String

        currentIndex = Me.ReadNextAttribute(currentIndex, endIndex, name, value)

        Do While currentIndex <= endIndex
            result.Add(name, value)
            currentIndex = Me.ReadNextAttribute(currentIndex, endIndex, name, value)
        Loop

        If Not IsNothing(name) Then
            ' Don't forget the last one!!! 
            result.Add(name, value)
        End If

        Return result
    End Function

    ''' <summary> 
    ''' Returns the index of the next start of "name=value" attribute pair expected to be within 
    ''' the startIndex and endIndex given. Returns endIndex + 1 if no attribute could be 
    ''' found. 
    ''' </summary> 
    ''' <param name="startIndex">Where to start looking for start tag.</param> 
    ''' <param name="endIndex">End of space to look in.</param> 
    ''' <param name="name">[in/out] On input, should be Nothing reference, it will be populated 
    ''' with the attribute name if a new attribute is found, or if no new attribute is found, 
    ''' will remain Nothing.</param> 
    ''' <param name="value">[in/out] On input, should be Nothing reference, it will be populated 
    ''' with the attribute value if a new attribute is found, or if no new attribute is found, 
    ''' will remain Nothing.</param> 
    ''' <returns>The index of the next start of "name=value" attribute pair.</returns> 
    Private Function ReadNextAttribute(ByVal startIndex As Integer, ByVal endIndex As Integer, _
     ByRef name As String, ByRef value As String) As Integer
        '' Find the first letter... 
        Dim nameStart As Integer
        nameStart = startIndex
        Do While nameStart <= endIndex AndAlso Char.IsWhiteSpace(Me.Chars(nameStart))
            nameStart = nameStart + 1
        Loop

        If nameStart > endIndex Then
            ' No more attributes. 
            name = Nothing
            value = Nothing
            Return endIndex + 1
        End If

        ' Assert: nameStart < iml.Length. 
        If Not Char.IsLetter(Me.Chars(nameStart)) Then
            '' This is a malformed tag, throw error... 
            Throw New ImlParseException(String.Format( _
             "Invalid Attribute name at Line {0}, Column {1}.", _
             1 + Me.GetLineNumber(nameStart), 1 + Me.GetColumnNumber(nameStart)))
        End If

        '' Find the "=" char... 
        Dim separatorIndex As Integer
        separatorIndex = Me._Value.IndexOf("="c, nameStart + 1, endIndex - nameStart) - 1
        If nameStart > separatorIndex Then
            '' This is a malformed tag, throw error... 
            Throw New ImlParseException(String.Format( _
             "Attribute has no value at Line {0}, Column {1}.", _
             1 + Me.GetLineNumber(nameStart), 1 + Me.GetColumnNumber(nameStart)))
        End If
        name = Me._Value.Substring(nameStart, separatorIndex + 1 - nameStart)

        '' The value is determined by the first char after the "="... 
        '' Could be: ' - abc def', " - 'abc def' , #, or plain string - xyz". 
        Dim valueStart As Integer
        valueStart = separatorIndex + 2 ' to skip the "=" 
        ' After the "=" must be the first char of the value. 

        Dim valueEnd As Integer
        Select Case Me.Chars(valueStart)
            Case """"c
                valueStart = valueStart + 1 ' Go beyond the '"' char. 
                ' Try to find the terminating char... 
                valueEnd = Me._Value.IndexOf(""""c, valueStart, 2 + endIndex - valueStart) - 1

            Case "'"c
                valueStart = valueStart + 1 ' Go beyond the ''' char. 
                ' Try to find the terminating char... 
                valueEnd = Me._Value.IndexOf("'"c, valueStart, 2 + endIndex - valueStart) - 1

            Case Else
                valueEnd = valueStart
                Do While valueEnd <= endIndex
                    Dim c As Char

                    c = Me._Chars(valueEnd)
                    If Char.IsWhiteSpace(c) OrElse ">"c = c OrElse "/"c = c Then
                        ' This is the terminating char for this non-delimited 'word'... 
                        valueEnd = valueEnd - 1
                        Exit Do
                    End If

                    valueEnd = valueEnd + 1
                Loop
        End Select

        If valueStart = valueEnd + 1 Then
            value = ""
        Else
            '' This is the last sanity check and if it fails, we have a malformed tag. 
            If valueStart > valueEnd Then
                ' This means the closing is before the base. 
                '' This is a malformed tag, throw error... 
                Throw New ImlParseException(String.Format( _
                 "Attribute has no value at Line {0}, Column {1}.", _
                 1 + Me.GetLineNumber(valueStart), 1 + Me.GetColumnNumber(valueStart)))
            End If
            value = Me._Value.Substring(valueStart, valueEnd + 1 - valueStart)
        End If

        Select Case Me.Chars(valueStart - 1)
            Case """"c, "'"c
                ' We are looking for the '"' or ''' char after this attribute value. Skip past it. 
                Return valueEnd + 2
            Case Else
                Return valueEnd + 1
        End Select
    End Function

#End Region '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

#Region " Internal & Private Methods " '''''''''''''''''''''''''''''''''''''''

    ''' <summary> 
    ''' Given an index, returns the number of line feeds before that index. 
    ''' </summary> 
    Public Function GetLineNumber(ByVal index As Integer) As Integer
        Debug.Assert(index >= 0)
        If index > Me._PreviousGetLineNumberIndex Then
            Me._PreviousGetLineNumberReturnValue = Me._PreviousGetLineNumberReturnValue + _
                BaseClasses.Utils.StringUtils.GetCharCount(_Value, _NEWLINE_CHAR, _
                Me._PreviousGetLineNumberIndex, _
                index - Me._PreviousGetLineNumberIndex)
            Me._PreviousGetLineNumberIndex = index
        ElseIf index < Me._PreviousGetLineNumberIndex Then
            If index = 0 Then
                Me._PreviousGetLineNumberReturnValue = 0
            Else
                Me._PreviousGetLineNumberReturnValue = BaseClasses.Utils.StringUtils.GetCharCount( _
                    _Value, _NEWLINE_CHAR, 0, index)
            End If
            Me._PreviousGetLineNumberIndex = index
        End If

        Return Me._PreviousGetLineNumberReturnValue
    End Function

    ''' <summary> 
    ''' Given an index, returns the column of that character. Since many characters can have the 
    ''' same column (in fact at least 80), this number is less meaningful than the value returned 
    ''' by GetLineNumbers(). 
    ''' </summary> 
    Public Function GetColumnNumber(ByVal index As Integer) As Integer
        Debug.Assert(index >= 0)
        Dim result As Integer = 0
        If index > 0 Then
            Dim lastLineFeed As Integer = _Value.LastIndexOf(_NEWLINE_CHAR, index - 1)
            result = index - lastLineFeed - 1
        End If
        Return result
    End Function

#End Region '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

#Region " Private Data " '''''''''''''''''''''''''''''''''''''''''''''''''''''''

    Private Const _NEWLINE_CHAR As Char = Microsoft.VisualBasic.ControlChars.Lf

    ' Members holding the private backing fields of the public properties 
    ' above. 
    Private _Value As String
    Private _Length As Integer
    Private _Chars() As Char

    Private _PreviousGetLineNumberIndex As Integer = 0
    Private _PreviousGetLineNumberReturnValue As Integer = 0

#End Region '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

End Class
End Namespace
