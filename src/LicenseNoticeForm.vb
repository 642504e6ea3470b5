' A notice form whose link label sends the user either to the purchase page or to their account
' page, chosen from the clicked link's data.
Imports BaseClasses.Utils

Partial Class LicenseNoticeForm
	Inherits System.Windows.Forms.Form

	Friend Sub New()
		InitializeComponent()
	End Sub

	''' <summary>
	''' Nothing happens when the link data is Nothing or empty. Matching upper-cases both sides, so
	''' "Buy" counts as "BUY" and wins over ACCOUNT. Any other non-empty data opens the account
	''' page.
	''' </summary>
	Private Sub linkLBL_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles linkLBL.LinkClicked
		Dim linkData As String = ""
		linkData = CStr(e.Link.LinkData)
		If Not IsNothing(linkData) AndAlso linkData <> "" Then
			If StringUtils.InvariantUCase(linkData).IndexOf(StringUtils.InvariantUCase("BUY")) >= 0 Then
				GalvaVik.DesignerUI.HelpLauncher.OpenBuyPage()
			ElseIf StringUtils.InvariantUCase(linkData).IndexOf(StringUtils.InvariantUCase("ACCOUNT")) >= 0 Then
				GalvaVik.DesignerUI.HelpLauncher.OpenMyAccount()
			Else
				GalvaVik.DesignerUI.HelpLauncher.OpenMyAccount()
			End If
		End If
	End Sub
End Class
