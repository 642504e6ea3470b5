' Keeps four address lists (From, To, Cc, Bcc) in step with four text boxes of a Windows Forms
' dialog. Each list field holds EmailAddress objects and is replaced wholesale whenever
' UpdateEmailAddressItemList, which takes it ByRef, reparses its box. After a successful reparse
' the box is rewritten from the list in a ", "-separated form. Click handlers reparse silently and
' then select the address under the caret; Leave handlers reparse with error messages and return
' the caret to just after an invalid entry; double-click handlers run the Leave logic before
' calling ProcessMouseDoubleClick. EncodeAddresses turns a list into one URL-encoded string.
Imports System.Web
Imports GalvaVik.Designer

Namespace DesignerUI
    Partial Friend Class SendEmailForm

        ''' <summary>
        ''' Each list holds EmailAddress instances in the order they appear in its text box, and
        ''' GetItemFromRichTextBoxUpdateText relies on that order when it locates them in the text.
        ''' </summary>
        Friend FromAddresses As ArrayList = New ArrayList
        Friend ToAddresses As ArrayList = New ArrayList
        Friend CcAddresses As ArrayList = New ArrayList
        Friend BccAddresses As ArrayList = New ArrayList

        Friend Sub New()
            MyBase.New()
            ' This function is required by the Windows Form Designer
            InitializeComponent()
            ' The four buttons' Click events are attached here, after InitializeComponent has
            ' created the controls, while the text box events are wired through Handles clauses.
            AddHandler FromButtonControl.Click, AddressOf btnFrom_Click
            AddHandler ToButtonControl.Click, AddressOf btnTo_Click
            AddHandler CcButtonControl.Click, AddressOf btnCC_Click
            AddHandler BccButtonControl.Click, AddressOf btnBcc_Click
        End Sub

        Private Sub txtFrom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FromTextBoxControl.Click
            Dim tb As TextBox = CType(sender, TextBox)

            ' The text is reparsed only when the user has edited it, and ShowErrorMessage is False
            ' so a click never shows a message box. A -1 result means every token was valid or the
            ' box was empty, and the list was replaced, so the text can be rewritten in canonical
            ' form.
            If tb.Modified Then
                Dim r As Integer
                r = UpdateEmailAddressItemList(tb, FromAddresses, False)
                If (r = -1) Then
                    ' Rewriting Text moves the caret, so its old position is saved and restored
                    ' before UpdateHighlight reads SelectionStart.
                    Dim caret As Integer = tb.SelectionStart
                    tb.Text = GetAllEmailAddressesAsString(FromAddresses)
                    tb.SelectionStart = caret
                End If
            End If

            ' This runs even when nothing was edited, so a plain click selects the whole address
            ' under the caret.
            UpdateHighlight(CType(sender, TextBox), FromAddresses)
        End Sub
        Private Sub txtTo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToTextBoxControl.Click
            Dim tb As TextBox = CType(sender, TextBox)

            If tb.Modified Then
                Dim r As Integer
                r = UpdateEmailAddressItemList(tb, ToAddresses, False)
                If (r = -1) Then
                    Dim caret As Integer = tb.SelectionStart
                    tb.Text = GetAllEmailAddressesAsString(ToAddresses)
                    tb.SelectionStart = caret
                End If
            End If

            UpdateHighlight(CType(sender, TextBox), ToAddresses)
        End Sub
        Private Sub txtCc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CcTextBoxControl.Click
            Dim tb As TextBox = CType(sender, TextBox)

            If tb.Modified Then
                Dim r As Integer
                r = UpdateEmailAddressItemList(tb, CcAddresses, False)
                If (r = -1) Then
                    Dim caret As Integer = tb.SelectionStart
                    tb.Text = GetAllEmailAddressesAsString(CcAddresses)
                    tb.SelectionStart = caret
                End If
            End If

            UpdateHighlight(CType(sender, TextBox), CcAddresses)
        End Sub
        Private Sub txtBcc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BccTextBoxControl.Click
            Dim tb As TextBox = CType(sender, TextBox)

            If tb.Modified Then
                Dim r As Integer
                r = UpdateEmailAddressItemList(tb, BccAddresses, False)
                If (r = -1) Then
                    Dim caret As Integer = tb.SelectionStart
                    tb.Text = GetAllEmailAddressesAsString(BccAddresses)
                    tb.SelectionStart = caret
                End If
            End If

            UpdateHighlight(CType(sender, TextBox), BccAddresses)
        End Sub

        Private Sub txtFrom_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FromTextBoxControl.DoubleClick
            ' Calling the Leave handler first commits and validates any pending edit, so the list
            ' passed next matches the text. Only the From box passes True as the last argument.
            txtFrom_Leave(sender, e)
            ProcessMouseDoubleClick("Edit From email address", CType(sender, TextBox), FromAddresses, True)
        End Sub
        Private Sub txtTo_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToTextBoxControl.DoubleClick
            txtTo_Leave(sender, e)
            ProcessMouseDoubleClick("Edit To email address", CType(sender, TextBox), ToAddresses, False)
        End Sub
        Private Sub txtCc_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CcTextBoxControl.DoubleClick
            txtCc_Leave(sender, e)
            ProcessMouseDoubleClick("Edit Cc email address", CType(sender, TextBox), CcAddresses, False)
        End Sub
        Private Sub txtBcc_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BccTextBoxControl.DoubleClick
            txtBcc_Leave(sender, e)
            ProcessMouseDoubleClick("Edit Bcc email address", CType(sender, TextBox), BccAddresses, False)
        End Sub


        Private Sub txtFrom_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles FromTextBoxControl.Leave
            Dim tb As TextBox = CType(sender, TextBox)
            If (tb.Modified) Then
                Dim Pos As Integer
                ' ShowErrorMessage is True, so an invalid address is reported. A non-negative Pos
                ' is the 0-based index just past that address, and in that case the list has been
                ' put back to its previous contents.
                Pos = UpdateEmailAddressItemList(tb, FromAddresses, True)
                ' if trim failed, the Pos will return the position where a trim failed and leave reset to where the error occured
                If Pos < 0 Then
                    tb.Text = GetAllEmailAddressesAsString(FromAddresses)
                Else
                    ' Focus is requested through BeginInvoke so that it runs after the Leave event
                    ' has finished, rather than inside it.
                    Me.BeginInvoke(New MethodInvoker(AddressOf tb.Focus))
                    tb.SelectionStart = Pos
                    tb.SelectionLength = 0
                End If
            End If
        End Sub
        Private Sub txtTo_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToTextBoxControl.Leave
            Dim tb As TextBox = CType(sender, TextBox)
            If (tb.Modified) Then
                Dim Pos As Integer
                Pos = UpdateEmailAddressItemList(tb, ToAddresses, True)
                ' if trim failed, the Pos will return the position where a trim failed and leave reset to where the error occured
                If Pos < 0 Then
                    tb.Text = GetAllEmailAddressesAsString(ToAddresses)
                Else
                    Me.BeginInvoke(New MethodInvoker(AddressOf tb.Focus))
                    tb.SelectionStart = Pos
                    tb.SelectionLength = 0
                End If
            End If
        End Sub
        Private Sub txtCc_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles CcTextBoxControl.Leave
            Dim tb As TextBox = CType(sender, TextBox)

            If (tb.Modified) Then
                Dim Pos As Integer
                Pos = UpdateEmailAddressItemList(tb, CcAddresses, True)
                ' if trim failed, the Pos will return the position where a trim failed and leave reset to where the error occured
                If Pos < 0 Then
                    tb.Text = GetAllEmailAddressesAsString(CcAddresses)
                Else
                    Me.BeginInvoke(New MethodInvoker(AddressOf tb.Focus))
                    tb.SelectionStart = Pos
                    tb.SelectionLength = 0
                End If
            End If
        End Sub
        Private Sub txtBcc_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles BccTextBoxControl.Leave
            Dim tb As TextBox = CType(sender, TextBox)

            If (tb.Modified) Then
                Dim Pos As Integer
                Pos = UpdateEmailAddressItemList(tb, BccAddresses, True)
                ' if trim failed, the Pos will return the position where a trim failed and leave reset to where the error occured
                If Pos < 0 Then
                    tb.Text = GetAllEmailAddressesAsString(BccAddresses)
                Else
                    Me.BeginInvoke(New MethodInvoker(AddressOf tb.Focus))
                    tb.SelectionStart = Pos
                    tb.SelectionLength = 0
                End If
            End If
        End Sub

        ''' <summary>
        ''' Turns the box text into trimmed tokens and rebuilds the list from them. It returns -1
        ''' when the list was replaced, or the 0-based text index just past the first invalid
        ''' address, in which case the list is restored. Because the list is ByRef, the caller's
        ''' field itself is swapped for the new list. Existing EmailAddress objects whose address
        ''' matches a token (ignoring case) are reused instead of recreated.
        ''' </summary>
        Private Function UpdateEmailAddressItemList(ByVal tb As TextBox, ByRef EmailAddressItems As ArrayList, ByVal ShowErrorMessage As Boolean) As Integer
            'parse the list item and check if the item already exists
            Dim ts As String = tb.Text

            Dim ExistingLst As ArrayList
            ExistingLst = New ArrayList

            Dim lst As ArrayList

            lst = ParseEmailAddressRichText(ts)

            ' Empty or all-separator text clears the list and counts as success, so callers
            ' rewrite the box as empty.
            If lst.Count = 0 Then
                EmailAddressItems = ExistingLst
                Return -1
            End If

            Dim emailaddressstring As String
            Dim EmailAddressEntity As Object

            ' Lst2 is a snapshot of the original list. The matching loop below removes entries
            ' from EmailAddressItems in place, so on a validation failure the snapshot is put back
            ' instead.
            Dim Lst2 As New ArrayList

            EmailAddressEntity = Nothing
            For Each EmailAddressEntity In EmailAddressItems
                Lst2.Add(EmailAddressEntity)
            Next

            Dim i As Integer = 0
            Dim SearchPos As Integer = 1

            If EmailAddressItems.Count = 0 Then
                ' in the case of entering the first email address into the box
                For i = 0 To lst.Count - 1
                    emailaddressstring = CStr(lst(i))
                    SearchPos = InStr(SearchPos, ts, emailaddressstring) + emailaddressstring.Length
                    If IsEmailValid(emailaddressstring) = False Then
                        If (ShowErrorMessage = True) Then
                            MessageBox.Show(Me, "Email address """ + emailaddressstring + """ is not valid. Please enter valid email address", "Invalid email address")
                        End If
                        EmailAddressItems = Lst2
                        Return SearchPos - 1
                    End If
                    ExistingLst.Add(New EmailAddress(emailaddressstring))
                Next
            Else
                Dim k As Integer = 0
                Dim EmailAddressStringParse As String
                For i = 0 To lst.Count - 1
                    Dim IsFound As Boolean = True
                    emailaddressstring = CStr(lst(i)).Trim()
                    SearchPos = InStr(SearchPos, ts, emailaddressstring) + emailaddressstring.Length
                    ' Only the remaining existing items are searched. On a case-insensitive match
                    ' the old object is reused, and items 0 through k are removed, which drops the
                    ' match and every unmatched item before it. For example, existing [a, b, c]
                    ' with text "c, a" reuses c, empties the list, and then builds a new
                    ' EmailAddress for a.
                    For k = 0 To EmailAddressItems.Count - 1
                        EmailAddressStringParse = CType(EmailAddressItems(k), EmailAddress).GetAddress().Trim
                        If emailaddressstring.Equals(EmailAddressStringParse, StringComparison.InvariantCultureIgnoreCase) Then
                            'found the same item, remove the old one
                            IsFound = False
                            ExistingLst.Add(EmailAddressItems(k))
                            Dim ii As Integer
                            For ii = 0 To k
                                EmailAddressItems.RemoveAt(0)
                            Next
                            Exit For
                        End If
                    Next
                    ' Only tokens that matched no existing item are validated; reused items are
                    ' not checked again.
                    If IsFound = True Then
                        If IsEmailValid(emailaddressstring) = False Then
                            If (ShowErrorMessage = True) Then
                                MessageBox.Show(Me, "Email address """ + emailaddressstring + """ is not valid. Please enter valid email address", "Invalid email address")
                            End If
                            EmailAddressItems = Lst2
                            Return SearchPos - 1
                        End If
                        ExistingLst.Add(New EmailAddress(emailaddressstring))
                    End If
                Next
            End If
            EmailAddressItems = ExistingLst
            Return -1

        End Function
        ''' <summary>
        ''' Splits on ';' and falls back to ',' only when no ';' is present, so "a;b,c" yields "a"
        ''' and "b,c". Blank pieces are skipped, and the others go untrimmed to
        ''' CreateEmailAddressTextbox.
        ''' </summary>
        Private Function ParseEmailAddressString(ByVal strEmailAddressList As String) As ArrayList

            Dim EmailAddressListString As String
            EmailAddressListString = strEmailAddressList

            Dim sar() As String
            sar = EmailAddressListString.Split(New Char() {";"c})

            If sar.Length = 1 Then
                sar = EmailAddressListString.Split(New Char() {","c})
            End If

            Dim EmailAddressItems As ArrayList = New ArrayList

            Dim i As Integer = 0
            Dim addressItem As EmailAddress
            While i < sar.Length
                If sar(i).Trim = "" Then
                    i = i + 1
                    Continue While
                End If
                addressItem = CreateEmailAddressTextbox(sar(i))
                EmailAddressItems.Add(addressItem)
                i = i + 1
            End While

            Return EmailAddressItems
        End Function

        ''' <summary>
        ''' Joins each item's GetAddressURL with ", " and URL-encodes the whole result, so the
        ''' separators are encoded too, with the space becoming "+".
        ''' </summary>
        Friend Function EncodeAddresses(ByVal EmailAddressItems As ArrayList) As String

            Dim i As Integer = 0
            Dim addressItem As EmailAddress
            Dim EmailAddressItemString As String = ""
            While i < EmailAddressItems.Count
                addressItem = CType(EmailAddressItems(i), EmailAddress)
                EmailAddressItemString += addressItem.GetAddressURL()
                If i < (EmailAddressItems.Count - 1) Then
                    EmailAddressItemString += ", "
                End If
                i = i + 1
            End While
            Return HttpUtility.UrlEncode(EmailAddressItemString)
        End Function

        ''' <summary>
        ''' Produces the canonical text written back into a box: each GetAddress joined by ", ",
        ''' with no leading or trailing separator. An empty list gives an empty string.
        ''' </summary>
        Private Function GetAllEmailAddressesAsString(ByRef EmailAddressItems As ArrayList) As String
            Dim EmailStrings As String = ""
            Dim item As EmailAddress
            For Each item In EmailAddressItems
                If EmailStrings <> "" Then
                    EmailStrings += ", "
                End If
                EmailStrings += item.GetAddress()
            Next
            Return EmailStrings
        End Function


#Region "Mouse Click and Double Click Routines"

        ''' <summary>
        ''' Selects the segment that contains the caret, and leaves the selection unchanged when no
        ''' segment contains it.
        ''' </summary>
        Private Sub UpdateHighlight(ByRef tb As TextBox, ByRef EmailAddressItems As ArrayList)
            Dim item As AddressSegment = Nothing
            item = Me.GetHighLight(tb, tb.SelectionStart, EmailAddressItems)
            If Not (item Is Nothing) Then
                SelectText(tb, item)
            End If
        End Sub

        Private Function GetHighLight(ByRef txtEmailAddress As TextBox, ByVal pos As Integer, ByRef EmailAddressItems As ArrayList) As AddressSegment
            Dim lst As ArrayList
            Dim curItem As AddressSegment
            lst = GetItemFromRichTextBoxUpdateText(txtEmailAddress.Text, EmailAddressItems)
            Dim item As AddressSegment = Nothing
            ' There is no early exit, so if several segments satisfy IsInPos, the last one wins;
            ' Nothing is returned when none does.
            For Each curItem In lst
                If curItem.IsInPos(pos) Then
                    item = curItem
                End If
            Next
            Return item
        End Function

        ''' <summary>
        ''' Does the same scan as GetHighLight but returns the index of the last matching segment,
        ''' or -1.
        ''' </summary>
        Private Function GetHighLightIndex(ByVal ts As String, ByVal pos As Integer, ByRef EmailAddressItems As ArrayList) As Integer
            Dim lst As ArrayList
            Dim i As Integer
            Dim curItem As AddressSegment
            Dim index As Integer = -1
            lst = GetItemFromRichTextBoxUpdateText(ts, EmailAddressItems)
            For i = 0 To lst.Count - 1
                curItem = CType(lst(i), AddressSegment)
                If curItem.IsInPos(pos) Then
                    index = i
                End If
            Next
            Return index
        End Function

        Private Sub SelectText(ByRef txtBox As TextBox, ByVal item As AddressSegment)
            Dim pos As Integer
            ' StartIndex is 1-based from InStr while SelectionStart is 0-based, hence the
            ' subtraction. A StartIndex of 0 (address not found in the text) is clamped to 0, and
            ' a StartIndex of 10 selects from index 9.
            pos = item.StartIndex - 1
            If pos < 0 Then
                pos = 0
            End If
            txtBox.SelectionStart = pos
            txtBox.SelectionLength = item.Length
        End Sub

        ''' <summary>
        ''' Builds one AddressSegment per list item, locating each address in the text in list
        ''' order.
        ''' </summary>
        Private Function GetItemFromRichTextBoxUpdateText(ByRef ts As String, ByRef EmailAddressItems As ArrayList) As ArrayList
            Dim obj As Object
            Dim item As EmailAddress
            Dim Pos As Integer = 1

            Dim lst2 As ArrayList
            lst2 = New ArrayList

            Dim objItem2 As AddressSegment
            Dim strEmailAddress As String
            For Each obj In EmailAddressItems

                item = CType(obj, EmailAddress)
                strEmailAddress = item.GetAddress()

                objItem2 = New AddressSegment()

                ' InStr gives 0 when the address does not occur at or after Pos.
                objItem2.StartIndex = InStr(Pos, ts, strEmailAddress)

                objItem2.Length = strEmailAddress.Length
                lst2.Add(objItem2)
                Pos = objItem2.StartIndex + objItem2.Length - 1
            Next
            Return lst2
        End Function

        ''' <summary>
        ''' Uses the same separator rule as ParseEmailAddressString but returns trimmed strings
        ''' rather than objects, dropping blank pieces, so empty text gives an empty list.
        ''' </summary>
        Private Function ParseEmailAddressRichText(ByVal strEmailAddressList As String) As ArrayList

            Dim sar() As String
            Dim EmailItems As New ArrayList
            Dim EmailAddressEntitySingle As String

            sar = strEmailAddressList.Split(New Char() {";"c})
            If sar.Length = 1 Then
                sar = strEmailAddressList.Split(New Char() {","c})
            End If
            EmailAddressEntitySingle = ""
            For Each EmailAddressEntitySingle In sar
                If EmailAddressEntitySingle.Trim() <> "" Then
                    EmailItems.Add(EmailAddressEntitySingle.Trim)
                End If
            Next

            Return EmailItems

        End Function

#End Region

    End Class

End Namespace
