Namespace DesignerUI
Partial Friend Class RoleStoreForm

    Friend IsConfirmed As Boolean
    Friend SelectedConnectionString As String

    Friend Const MsxmlProvider As String = "msxml"
    Friend Const MsldapProvider As String = "msldap"

    Friend IsModified As Boolean
    Friend FileStoreNames As List(Of String)
    Friend AdStoreNames As List(Of String)
    ''' <summary>
    ''' Shared by all instances, so an entry stored by one dialog is what the next dialog and any
    ''' reader of StoreSettings see.
    ''' </summary>
    Friend Shared SharedSettingsStore As New RoleManagerStep.ConnectionStringEntry()
    Friend Shared SharedSettingsReady As Boolean = False

    Friend Shared Property StoreSettings() As RoleManagerStep.ConnectionStringEntry
        Get
            Return SharedSettingsStore
        End Get
        Set(ByVal value As RoleManagerStep.ConnectionStringEntry)
            SharedSettingsStore = value
        End Set
    End Property

    Friend Shared Property IsStoreSettingsReady() As Boolean
        Get
            Return SharedSettingsReady
        End Get
        Set(ByVal value As Boolean)
            SharedSettingsReady = value
        End Set
    End Property

    Private Function CleanUpString(ByVal connectString As String) As String
        Dim firstIndex As Integer = -1
        Dim cleanString As String = ""

        firstIndex = connectString.IndexOf("msxml")

        If (firstIndex >= 0) Then
            firstIndex = connectString.IndexOf("//", firstIndex) + 2 ' "//" lets us bypass "xml:"

            ' When no "//" follows, IndexOf gives -1, plus 2 is 1, so this test fails and the
            ' msldap check runs, ending with an empty result.
            If firstIndex > 1 Then
                cleanString = connectString.Substring(firstIndex)
                Return cleanString
            End If
        End If

        firstIndex = connectString.IndexOf("msldap")

        If (firstIndex >= 0) Then
            firstIndex = connectString.IndexOf("//", firstIndex) + 2 ' "//" lets us bypass "ldap:"

            If firstIndex > 1 Then
                cleanString = connectString.Substring(firstIndex)
                Return cleanString
            End If
        End If

        Return cleanString
    End Function

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButtonControl.Click

        ' Only Name and ConnectionString are cleared; IsRaw and RawXml keep whatever they held.
        SharedSettingsStore.ConnectionString = ""
        SharedSettingsStore.Name = ""

    End Sub

    ' this is wrong. It will accept
    '    a="test"  b="this"  a="or that"
    Private Function ValidateAuthorizationManagerString(ByVal connect As String) As Boolean

        ' Walks from each "=" to the next two quotes, counting an equals sign and a quote pair,
        ' then resumes after the closing quote, so an "=" inside a quoted value is skipped.
        Dim numEqual As Integer = 0
        Dim numQuotes As Integer = 0
        Dim numQuotePairs As Integer = 0
        Dim startIndex As Integer = connect.IndexOf("=")

        ' A match at index 0 also ends the loop, which cannot matter for input that begins with
        ' "<".
        While startIndex > 0
            numEqual += 1
            startIndex = connect.IndexOf("""", startIndex + 1)

            If startIndex < 0 Then
                Exit While
            End If

            startIndex = connect.IndexOf("""", startIndex + 1)

            If startIndex < 0 Then
                Exit While
            End If

            numQuotePairs += 1

            startIndex = connect.IndexOf("=", startIndex + 1)
        End While

        ' Counts every quote in the text, so the checks below can compare pairs found after "="
        ' against the total.
        startIndex = connect.IndexOf("""")

        While startIndex > 0
            numQuotes += 1
            startIndex = connect.IndexOf("""", startIndex + 1)
        End While

        If numEqual <> numQuotes \ 2 Or numQuotePairs <> numQuotes \ 2 Then
            Return False
        End If

        If numQuotes Mod 2 <> 0 Then
            Return False
        End If

        ' This allows name and connectionString plus at most two more quoted attributes.
        If numQuotePairs <> 2 And numQuotePairs <> 3 And numQuotePairs <> 4 Then
            Return False
        End If

        ' Both words only need to appear somewhere in the text, not as attribute names.
        If connect.IndexOf("name") < 0 OrElse connect.IndexOf("connectionString") < 0 Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Keeps the typed store in the shared entry and confirms: a connection string must name an
    ''' msxml or msldap store; a raw &lt;add name="..." connectionString="..."/&gt; entry must pass
    ''' ValidateAuthorizationManagerString. Anything else shows a message and leaves the form open.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkButtonControl.Click
        Dim connect As String = ConnectionStringTextBoxControl.Text.Trim()
        If connect.StartsWith("<") Then
            If Not ValidateAuthorizationManagerString(connect) Then
                MessageBox.Show("The entry must be of the form <add name=""..."" connectionString=""...""/>.", "Role Store", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If
            ' The raw branch leaves ConnectionString as it was, and the branch below leaves RawXml
            ' as it was.
            SharedSettingsStore.IsRaw = True
            SharedSettingsStore.RawXml = connect
        ElseIf CleanUpString(connect) = "" Then
            MessageBox.Show("Please enter a connection string starting with " & MsxmlProvider & ":// or " & MsldapProvider & "://.", "Role Store", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        Else
            SharedSettingsStore.IsRaw = False
            SharedSettingsStore.ConnectionString = connect
        End If
        ' A blank name box keeps the name already in the shared entry.
        If RoleStoreNameControl.Text.Trim() <> "" Then SharedSettingsStore.Name = RoleStoreNameControl.Text.Trim()
        ' Holds the trimmed text either way, whether it was stored as raw XML or as a connection
        ' string.
        SelectedConnectionString = connect
        IsConfirmed = True
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub RoleStoreForm_FormClosing(ByVal sender As Object, _
                                    ByVal e As System.Windows.Forms.FormClosingEventArgs)

        ' Without OK, the shared entry is blanked so nothing half-entered is left for later
        ' readers.
        If Not IsConfirmed Then
            SharedSettingsStore.ConnectionString = ""
            SharedSettingsStore.Name = ""
        End If

    End Sub

    Private Sub RoleStoreForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ConnectionStringTextBoxControl.KeyDown


        ' Enter reuses btnOK_Click with fresh EventArgs, so the same validation applies; on
        ' failure the message shows and the form stays open.
        If e.KeyCode = Keys.Enter Then
            Dim args As New System.EventArgs
            btnOK_Click(sender, args)
        End If

    End Sub


End Class
End Namespace
