Namespace DesignerUI

    ''' <summary>
    ''' Asks whether a layout file changed outside the designer may be overwritten. The caller adds
    ''' its reason to lblErrorMessage and may move the controls; Yes closes with OK, No with No.
    ''' cbxAlwaysOverwrite lets the user ask not to be asked again.
    ''' </summary>
    Friend Class OverwriteLayoutDlg
        Inherits System.Windows.Forms.Form

        ''' <summary>
        ''' The constructor leaves this label's text empty for the caller to fill; its 396 by 64
        ''' bounds leave room for several lines of wrapped text above the check box.
        ''' </summary>
        Friend ReadOnly lblErrorMessage As New Label()
        Friend ReadOnly cbxAlwaysOverwrite As New CheckBox()
        Friend ReadOnly btnYes As New Button()
        Friend ReadOnly btnNo As New Button()

        Friend Sub New()
            Me.Text = "Confirm Overwrite"
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.StartPosition = FormStartPosition.CenterParent
            Me.MinimizeBox = False
            Me.MaximizeBox = False
            Me.ShowInTaskbar = False
            ' The buttons are 75 wide at x 252 and 333, so No ends at 408 and keeps the same
            ' 12-pixel margin as the label on the left.
            Me.ClientSize = New Size(420, 150)
            lblErrorMessage.SetBounds(12, 12, 396, 64)
            cbxAlwaysOverwrite.Text = "Do not ask again"
            cbxAlwaysOverwrite.SetBounds(12, 84, 396, 20)
            btnYes.Text = "&Yes"
            ' Yes closes the dialog with OK, not Yes, so callers must compare the result against
            ' DialogResult.OK.
            btnYes.DialogResult = DialogResult.OK
            btnYes.SetBounds(252, 116, 75, 24)
            btnNo.Text = "&No"
            btnNo.DialogResult = DialogResult.No
            btnNo.SetBounds(333, 116, 75, 24)
            Me.Controls.AddRange(New Control() {lblErrorMessage, cbxAlwaysOverwrite, btnYes, btnNo})
            ' Enter chooses Yes and Escape chooses No, so a plain keyboard answer can confirm the
            ' overwrite.
            Me.AcceptButton = btnYes
            Me.CancelButton = btnNo
        End Sub

    End Class

    ''' <summary>
    ''' Warns that unlinking tables deletes pages and table definitions, listing each of them;
    ''' Yes goes ahead, No leaves everything as it is.
    ''' </summary>
    Friend Class UnlinkTablesDlg
        Inherits System.Windows.Forms.Form

        Friend ReadOnly lblMessage As New Label()
        Friend ReadOnly lstItems As New ListBox()
        Friend ReadOnly btnYes As New Button()
        Friend ReadOnly btnNo As New Button()

        ''' <summary>
        ''' Either array may be Nothing and is then skipped; pages are listed before tables, each
        ''' prefixed with "Page: " or "Table: ".
        ''' </summary>
        Friend Sub New(ByVal title As String, ByVal pagesToDelete As String(), ByVal tablesToDelete As String())
            Me.Text = title
            Me.FormBorderStyle = FormBorderStyle.Sizable
            Me.StartPosition = FormStartPosition.CenterParent
            Me.MinimizeBox = False
            Me.MaximizeBox = False
            Me.ShowInTaskbar = False
            Me.ClientSize = New Size(480, 320)
            lblMessage.Text = "The following pages and tables will be deleted. Are you sure you want to continue?"
            lblMessage.SetBounds(12, 12, 456, 36)
            lstItems.SetBounds(12, 52, 456, 224)
            ' With all four anchors the list grows and shrinks with the sizable form, and
            ' IntegralHeight False lets its height follow exactly instead of snapping to whole
            ' rows.
            lstItems.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
            lstItems.IntegralHeight = False
            If pagesToDelete IsNot Nothing Then
                For Each page As String In pagesToDelete
                    lstItems.Items.Add("Page: " & page)
                Next
            End If
            If tablesToDelete IsNot Nothing Then
                For Each table As String In tablesToDelete
                    lstItems.Items.Add("Table: " & table)
                Next
            End If
            btnYes.Text = "&Yes"
            ' Unlike OverwriteLayoutDlg, Yes here closes the dialog with DialogResult.Yes.
            btnYes.DialogResult = DialogResult.Yes
            btnYes.SetBounds(312, 286, 75, 24)
            ' The buttons keep to the bottom-right corner as the form is resized.
            btnYes.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
            btnNo.Text = "&No"
            btnNo.DialogResult = DialogResult.No
            btnNo.SetBounds(393, 286, 75, 24)
            btnNo.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
            Me.Controls.AddRange(New Control() {lblMessage, lstItems, btnYes, btnNo})
            ' Enter and Escape both go to No, so the deletion happens only when Yes itself is
            ' chosen.
            Me.AcceptButton = btnNo
            Me.CancelButton = btnNo
        End Sub

    End Class

End Namespace
