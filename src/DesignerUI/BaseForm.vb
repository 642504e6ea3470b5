Namespace DesignerUI

    ''' <summary>
    ''' The base of the button action dialogs (post-save step, redirect, send e-mail, URL
    ''' parameters): a help line at the bottom that UpdateHelpImage fills, a validation hook, and
    ''' the e-mail address helpers the address boxes use.
    ''' </summary>
    Friend Class BaseForm
        Inherits System.Windows.Forms.Form

        Friend ReadOnly HelpLabel As New Label()

        Friend Sub New()
            HelpLabel.Dock = DockStyle.Bottom
            HelpLabel.Height = 32
            HelpLabel.Padding = New Padding(4)
            HelpLabel.ForeColor = SystemColors.GrayText
            Me.Controls.Add(HelpLabel)
        End Sub

        ''' <summary>
        ''' Called before the dialog's choices are accepted; set e.Cancel to keep it open.
        ''' </summary>
        Public Overridable Sub OnValidateStep(ByVal e As System.ComponentModel.CancelEventArgs)
        End Sub

        ''' <summary>
        ''' Shows the help text of the chosen option; without text the help line is cleared.
        ''' </summary>
        Friend Sub UpdateHelpImage(Optional ByVal helpText As String = "")
            HelpLabel.Text = If(helpText, "")
        End Sub

        ''' <summary>
        ''' One address: a local part, "@", and a domain of at least two dot-separated labels, with
        ''' no spaces, commas or semicolons.
        ''' </summary>
        Friend Function IsEmailValid(ByVal address As String) As Boolean
            If address Is Nothing Then Return False
            Return System.Text.RegularExpressions.Regex.IsMatch(address.Trim(), "^[^@\s,;<>]+@[^@\s,;<>.]+(\.[^@\s,;<>.]+)+$")
        End Function

        Friend Function CreateEmailAddressTextbox(ByVal address As String) As EmailAddress
            Return New EmailAddress(If(address, "").Trim())
        End Function

        ''' <summary>
        ''' Lets the user edit the address under the caret of an address box in a small input
        ''' dialog titled title. An empty answer removes the address, an invalid one is refused.
        ''' With singleAddress only the edited address is kept. The box is rewritten from the list.
        ''' </summary>
        Friend Sub ProcessMouseDoubleClick(ByVal title As String, ByVal box As TextBox, ByVal addresses As ArrayList, ByVal singleAddress As Boolean)
            Dim index As Integer = AddressIndexAt(box.Text, box.SelectionStart, addresses)
            Dim current As String = If(index >= 0, CType(addresses(index), EmailAddress).GetAddress(), "")
            Dim answer As String = Microsoft.VisualBasic.Interaction.InputBox("E-mail address:", title, current)
            If answer Is Nothing OrElse answer = current Then Return
            answer = answer.Trim()
            If answer.Length > 0 AndAlso Not IsEmailValid(answer) Then
                MessageBox.Show(Me, "Email address """ & answer & """ is not valid. Please enter valid email address", "Invalid email address")
                Return
            End If
            If singleAddress Then addresses.Clear() : index = -1
            If index >= 0 Then
                If answer.Length = 0 Then addresses.RemoveAt(index) Else addresses(index) = CreateEmailAddressTextbox(answer)
            ElseIf answer.Length > 0 Then
                addresses.Add(CreateEmailAddressTextbox(answer))
            End If
            Dim parts As New List(Of String)
            For Each item As EmailAddress In addresses
                parts.Add(item.GetAddress())
            Next
            box.Text = String.Join(", ", parts.ToArray())
            box.Modified = False
        End Sub

        ''' <summary>
        ''' The index of the address whose text covers the 0-based position, or -1.
        ''' </summary>
        Private Shared Function AddressIndexAt(ByVal text As String, ByVal position As Integer, ByVal addresses As ArrayList) As Integer
            Dim searchFrom As Integer = 0
            For i As Integer = 0 To addresses.Count - 1
                Dim address As String = CType(addresses(i), EmailAddress).GetAddress()
                If address.Length = 0 Then Continue For
                Dim start As Integer = text.IndexOf(address, searchFrom, StringComparison.Ordinal)
                If start < 0 Then Continue For
                If position >= start AndAlso position <= start + address.Length Then Return i
                searchFrom = start + address.Length
            Next
            Return -1
        End Function

    End Class

End Namespace
