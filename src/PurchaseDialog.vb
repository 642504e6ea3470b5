' Handles clicks on the dialog's buy link by reading the clicked link's LinkData and opening
' either the buy page or the account page, matching text without regard to case.
#Region "Imports statements"

Imports BaseClasses.Utils
Imports GalvaVik.DesignerUI

#End Region
#Region "Class header"
Partial Friend Class PurchaseDialog
#End Region
#Region "Embedded classes"

#End Region
#Region "Constants"

#End Region
#Region "Member variables"

#End Region
#Region "Constructors/Finalizers"
    Friend Sub New()
        InitializeComponent()
    End Sub
#End Region
#Region "Member functions"
    Private Sub lnkLicensinginfo_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles _buyLink.LinkClicked
        Dim LinkName As String = ""
        LinkName = CStr(e.Link.LinkData)
        ' Missing or empty LinkData opens nothing.
        If Not IsNothing(LinkName) AndAlso LinkName <> "" Then
            ' BUY is tested first, so LinkData containing both words, such as "BuyAccount", opens
            ' the buy page rather than the account page.
            If StringUtils.InvariantUCase(LinkName).IndexOf(StringUtils.InvariantUCase("BUY")) >= 0 Then
                HelpLauncher.OpenBuyPage()
            ElseIf StringUtils.InvariantUCase(LinkName).IndexOf(StringUtils.InvariantUCase("ACCOUNT")) >= 0 Then
                HelpLauncher.OpenMyAccount()
            Else
                ' Any other non-empty LinkData opens My Account, which holds the registration key.
                HelpLauncher.OpenMyAccount()
            End If
        End If
    End Sub
#End Region
End Class
