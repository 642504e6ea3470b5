' Keeps a table that maps method-name keywords to lines of advice, and produces that advice as
' comment lines for generated code that mentions a keyword. AppendHints rebuilds the table through
' BuildHints on every call, which also replaces the Shared HintsByMethod field. It then searches
' the code for each keyword, ignoring case, and for each match emits every advice line on a new
' line, prefixed by the given comment start and a space. The result contains only the hint lines,
' never the code itself, and the order of the hints follows the Hashtable's key order rather than
' the order in which they were added.
Imports System.Text

Namespace Designer
    Friend Class OverrideHints
        ''' <summary>
        ''' The field is replaced with a new table each time BuildHints runs, and it stays Nothing
        ''' until the first call.
        ''' </summary>
        Friend Shared HintsByMethod As Hashtable

        ''' <summary>
        ''' Adds 18 keys. Hashtable.Add throws ArgumentException on a duplicate key, so a new key
        ''' must differ from every existing one. Each value is an ArrayList of fragments, and each
        ''' fragment becomes one comment line. Leading spaces in a fragment are kept, so the output
        ''' shows them after the prefix.
        ''' </summary>
        Friend Shared Function BuildHints() As Hashtable
            HintsByMethod = New Hashtable()
            Dim key As String
            Dim value As ArrayList

            'binding method
            key = "DataBind"
            ' A new ArrayList is created for each key; adding to the previous list instead would
            ' attach these lines to the previous key as well.
            value = New ArrayList()
            value.Add("If you are trying to override the DataBind() functionality before the data bind")
            value.Add(" try to override the LaodData() instead")
            HintsByMethod.Add(key, value)

            'buttonClick event method
            key = "OnApplicationEvent"
            value = New ArrayList()
            value.Add("If you are overriding OnApplicationEvent in order to customize ")
            value.Add("SaveData or AddData for a  Add Or Save button, then add a button click event handler.")
            value.Add("If you are overriding OnApplicationEvent in order to handle a ")
            value.Add("custom event for a custom button, then add a button click event handler for the custom button.")
            HintsByMethod.Add(key, value)

            'CommitTransaction method
            key = "PostCommitTransaction"
            value = New ArrayList()
            value.Add("If you are trying to do some custom action")
            value.Add(" after the database save and commit occurs, ")
            value.Add(" then override the CommitTransaction() function and ")
            value.Add(" call the base CommitTransaction() and then do your custom actions.")
            HintsByMethod.Add(key, value)

            'validation method
            key = "ServerValidate"
            value = New ArrayList()
            value.Add("If you are trying to do some custom validation then override the ")
            value.Add(" Validate() function.")
            HintsByMethod.Add(key, value)

            'export method
            key = "Export"
            value = New ArrayList()
            value.Add("If you are trying to customize the Export function then")
            value.Add(" override the export button click event handler method.")
            HintsByMethod.Add(key, value)

            'where clause method
            key = "PreRunQuery"
            value = New ArrayList()
            value.Add("If you are trying to add an additional wherecaluse to the query")
            value.Add(" or an extra filter object to customize the query then")
            value.Add(" override the CreateWhereClause() method.")
            HintsByMethod.Add(key, value)

            'OnDataBound method
            key = "OnDataBound"
            value = New ArrayList()
            value.Add("If you are handling OnDataBound event to filter it or preselect a value then ")
            value.Add("override the CreateWhereClause() method.")
            HintsByMethod.Add(key, value)

            'string encoding method
            key = "EncodeStringForHtmlDisplay"
            value = New ArrayList()
            value.Add("Override the DataBind() and call the ")
            value.Add(" baseClaases EncodeStringForHtmlDisplay() method in it.")
            HintsByMethod.Add(key, value)

            'OnDataChanged method
            key = "OnDataChanged"
            value = New ArrayList()
            value.Add("If you want to to some custom action when DataChanged ")
            value.Add("event occurs then override the LoadData() method.")
            HintsByMethod.Add(key, value)

            'set UI data method
            key = "PostSetUIData"
            value = New ArrayList()
            value.Add("If you are trying to do some custom action ")
            value.Add(" after the UI data is set then ")
            value.Add("override the DataBind() method or the ")
            value.Add("LoadData() method.")
            HintsByMethod.Add(key, value)

            'repopulate filters method
            key = "PreSelectDropdownFilter"
            value = New ArrayList()
            value.Add("If you are trying to customize drop down filter items")
            value.Add(" then CreateWhereClause() and the populate filter methods.")
            HintsByMethod.Add(key, value)

            'data reader created event in run query
            key = "DataReaderCreated"
            value = New ArrayList()
            value.Add("If you are handling the DataReaderCreated event to add custom")
            value.Add("sorting then override the CreateOrderBy() method.")
            HintsByMethod.Add(key, value)

            'GetUIData method
            key = "PreGetUIData"
            value = New ArrayList()
            value.Add("If you are trying to do some custom action after getting the ")
            value.Add("data from UI then override the SaveData() method.")
            HintsByMethod.Add(key, value)

            'checksum method
            key = "ValidateCheckSum"
            value = New ArrayList()
            value.Add("If you are trying to do suppress the concurrency validation then")
            value.Add(" override the SaveData() method.")
            HintsByMethod.Add(key, value)

            'validate method
            key = "ValidateData"
            value = New ArrayList()
            value.Add("If you are trying to customize Validation")
            value.Add(" override the Validate() method.")
            HintsByMethod.Add(key, value)

            'run query method
            key = "PostRunQuery"
            value = New ArrayList()
            value.Add("If you want to do some custom actions after the ")
            value.Add("query has been executed then override the LoadData() method.")
            HintsByMethod.Add(key, value)

            'set UI data method
            key = "PreSetUIData"
            value = New ArrayList()
            value.Add("If you want to customiza the data after the query has run")
            value.Add(" and before the UI is set then override the DataBind() method.")
            HintsByMethod.Add(key, value)

            'get UI data method
            key = "PostGetUIData"
            value = New ArrayList()
            value.Add("If you want to do any custom actions after reading the data from UI")
            value.Add(" and before saving to the database then override the SaveData() method.")
            HintsByMethod.Add(key, value)

            Return HintsByMethod
        End Function

        ''' <summary>
        ''' The comment start, for example "'" or "//", is placed before every emitted line. The
        ''' table is rebuilt on each call, so every call pays the full setup cost.
        ''' </summary>
        Friend Shared Function AppendHints(ByVal genCode As String, ByVal codeCommentBeging As String) As String
            Dim keywordMessages As Hashtable

            keywordMessages = BuildHints()

            Dim strB As New StringBuilder()

            ' Hashtable key order is unspecified, so the order of the emitted hint groups may
            ' differ from the order in which BuildHints added them.
            For Each key As String In keywordMessages.Keys
                ' Matching is a plain substring test, so "DataBind" also matches "databinding"
                ' anywhere in the code, including in comments. A keyword that appears several
                ' times still adds its hints only once.
                If genCode.IndexOf(key, StringComparison.InvariantCultureIgnoreCase) > -1 Then
                    Dim lineValues As ArrayList = CType(keywordMessages(key), ArrayList)
                    For Each lineValue As String In lineValues
                        ' Example: with the prefix "'" and the fragment "Override the DataBind()
                        ' and call the ", this appends CRLF followed by "' Override the DataBind()
                        ' and call the ". Because every line begins with a line break, a non-empty
                        ' result starts with a new line.
                        strB.Append(vbCrLf & codeCommentBeging & " " & lineValue)
                    Next
                End If
            Next

            Return strB.ToString()
        End Function
    End Class
End Namespace
