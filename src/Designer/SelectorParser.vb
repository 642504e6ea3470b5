' Extracts the distinct CSS class names from style-sheet text so they can be offered as
' SelectOption choices. The constructor strips comments, rule bodies, HTML comment markers and
' tags, and keeps the rest in Source. GetSelectors then scans Source for "." followed by letters
' or underscores, collects each name once, sorts the names and wraps each in a SelectOption, with
' an optional default option placed first. The result is also kept in Selectors.
Namespace Designer
  Class SelectorParser

#Region " Constructor "
    Friend Sub New(ByVal cssStrParam As String)
      Me.Source = cssStrParam
      If Not IsNothing(Me.Source) AndAlso Me.Source.Trim.Length > 0 Then
        ' Comments go first, so braces or tags written inside a comment do not affect the later
        ' passes.
        Me.Source = Me.RemoveDelimitedSection(Me.Source, "/*", "*/")
        ' Removing rule bodies keeps dots in values such as "0.5em" from being read as class
        ' names. Each removed section becomes a single space, which leaves a character after a
        ' selector like ".btn{…}".
        Me.Source = Me.RemoveDelimitedSection(Me.Source, "{", "}")
        Me.Source = Me.Source.Replace("<!--", "")
        Me.Source = Me.Source.Replace("-->", "")
        Me.Source = Me.RemoveDelimitedSection(Me.Source, "<", ">")
      Else
        ' Nothing or whitespace-only input becomes an empty Source, which yields no class names.
        Me.Source = ""
      End If
    End Sub

#End Region

#Region " Variables "

    Friend Source As String
    Friend Selectors() As SelectOption

#End Region

#Region " Properties "
#End Region

#Region " Methods "

    Friend Function GetSelectors(Optional ByVal DefaultCSSClass As SelectOption = Nothing) As SelectOption()
      Me.Selectors = Me.BuildSelectors(Me.Source, DefaultCSSClass)
      Return Me.Selectors
    End Function

    ''' <summary>
    ''' For ".nav a.active, .btn" the names found are "nav", "active" and "btn", returned sorted as
    ''' active, btn, nav. A name must be at least two characters long, and duplicates are dropped.
    ''' </summary>
    Protected Function BuildSelectors(ByVal inStr As String, Optional ByVal theDefaultCSSClass As SelectOption = Nothing) As SelectOption()
      Dim every As Integer
      Dim everyList As New ArrayList
      Dim everys As New ArrayList
      'Now get all of the ".<cssclass>" elements into a flat array of strings
      If Not IsNothing(inStr) AndAlso inStr.Length > 0 Then
        Dim whatClosesSearch, whatOpensSearch As String
        Dim closeSearch, openSearch As Integer
        'Get all of the user defined css classes (i.e. those in ".<cssclass>")
        whatOpensSearch = "."
        openSearch = inStr.IndexOf(whatOpensSearch, StringComparison.InvariantCulture)
        ' The name runs from just after the dot to the first character that is not an ASCII letter
        ' or underscore, so ".col-md-6" yields "col".
        closeSearch = Me.SkipIdentifier(inStr, openSearch + whatOpensSearch.Length)
        ' The loop ends when no further dot is found, and also when a name runs to the very end of
        ' the text, so such a final name is not collected.
        While (openSearch >= 0 AndAlso closeSearch < inStr.Length)
          If (closeSearch >= 0 AndAlso closeSearch < inStr.Length) Then
            whatClosesSearch = inStr.Substring(openSearch + whatOpensSearch.Length, closeSearch - (openSearch + whatOpensSearch.Length))
            whatClosesSearch = whatClosesSearch.Trim()
            If ((whatClosesSearch.Length > 1) AndAlso Not everyList.Contains(whatClosesSearch)) Then
              everyList.Add(whatClosesSearch)
            End If
            ' The next search starts past the end of the name just read, so dots inside an
            ' already-read name are not revisited.
            openSearch = inStr.IndexOf(whatOpensSearch, closeSearch + 1, StringComparison.InvariantCulture)
            closeSearch = Me.SkipIdentifier(inStr, openSearch + whatOpensSearch.Length)
          End If
          everyList.Sort()
        End While
      End If
      For every = 0 To everyList.Count - 1
        ' Each option uses the class name for both of its constructor arguments.
        everys.Add(New SelectOption(everyList.Item(every), Convert.ToString(everyList.Item(every))))
      Next
      If Not IsNothing(theDefaultCSSClass) Then
        ' The default option always goes first, ahead of the sorted names, and is not checked
        ' against them for duplicates.
        everys.Insert(0, theDefaultCSSClass)
      End If
      Return CType(everys.ToArray(GetType(SelectOption)), SelectOption())
    End Function

    Protected Function IsIdentifierStart(ByVal chr As Char) As Boolean
      Select Case chr
        Case "a"c To "z"c, "A"c To "Z"c, "_"c
          Return True
        Case Else
          Return False
      End Select
    End Function


    ''' <summary>
    ''' Returns the index of the first character at or after startingPoint that is not a letter or
    ''' underscore, or the string's length if the name runs to the end. If fewer than two characters
    ''' remain from startingPoint, startingPoint is returned unchanged. For "x .ab c" with
    ''' startingPoint 3 the result is 5.
    ''' </summary>
    Protected Function SkipIdentifier(ByVal inStr As String, ByVal startingPoint As Integer) As Integer
      Dim searchIndex As Integer = startingPoint
      If Not IsNothing(inStr) AndAlso inStr.Length > startingPoint + 1 Then
        Dim searchFinshed As Boolean = False
        Do While searchIndex >= 0 AndAlso searchIndex < inStr.Length AndAlso Not searchFinshed AndAlso searchIndex < inStr.Length
          searchFinshed = Not (Me.IsIdentifierStart(inStr.Chars(searchIndex)))
          searchIndex += 1
        Loop
        If searchFinshed Then
          ' The loop has already stepped past the character that ended the name, so the index
          ' moves back by one to point at it.
          searchIndex -= 1
        End If
      End If
      Return searchIndex
    End Function

    ''' <summary>
    ''' Repeatedly cuts out the text from the first begin token through the first end token and puts
    ''' one space in its place. Input is returned unchanged when it or either token is Nothing or
    ''' blank.
    ''' </summary>
    Protected Function RemoveDelimitedSection(ByVal inStr As String, ByVal beginToken As String, ByVal endToken As String)
      If Not IsNothing(inStr) AndAlso inStr.Trim.Length >= 1 Then
        If Not IsNothing(beginToken) Then
          If beginToken.Trim.Length >= 1 Then
            If Not IsNothing(endToken) Then
              If endToken.Trim.Length >= 1 Then
                Dim startToken As Integer
                Dim endIt As Integer
                Dim start As String
                Dim fin As String
                startToken = inStr.IndexOf(beginToken, StringComparison.InvariantCulture)
                endIt = inStr.IndexOf(endToken, StringComparison.InvariantCulture)
                ' The loop stops as soon as the first end token lies before the first begin token,
                ' so "a } b { c }" is left as it is. Nested sections are cut at the first closer:
                ' "{ a { b } c }" leaves "  c }".
                While (startToken >= 0 AndAlso endIt >= startToken + beginToken.Length)
                  If startToken > 0 Then
                    start = inStr.Substring(0, startToken)
                  Else
                    start = ""
                  End If
                  If endIt < inStr.Length - endToken.Length Then
                    fin = inStr.Substring(endIt + endToken.Length)
                  Else
                    fin = ""
                  End If
                  inStr = start + " " + fin
                  startToken = inStr.IndexOf(beginToken, StringComparison.InvariantCulture)
                  endIt = inStr.IndexOf(endToken, StringComparison.InvariantCulture)
                End While
              End If
            End If
          End If
        End If
      End If
      Return inStr
    End Function

#End Region

  End Class
End Namespace
