<%@ Page Language="VB" %>
<script runat="server">
    ' The Live Preview page of GalvaVik Designer, written into the application's Temp folder:
    ' it shows the page given by URL, an .aspx page by opening its address and a user control
    ' (PageType ascx) inside this page.
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs)
        Dim pageURL As String = Request.QueryString("URL")
        Dim isEncrypted As String = Request.QueryString("Encrypted")
        If pageURL Is Nothing OrElse pageURL = "" Then
            Return
        End If
        If Request.QueryString("PageType") = "ascx" Then
            PreviewForm.Controls.Add(LoadControl(pageURL))
        Else
            '[ParameteReplaceFunction]
            Response.Redirect(pageURL)
        End If
    End Sub
</script>
<!DOCTYPE html PUBLIC "-//W3C//DTD XHTML 1.0 Transitional//EN" "http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd">
<html xmlns="http://www.w3.org/1999/xhtml">
<head>
    <title>Live Preview</title>
</head>
<body>
    <form id="PreviewForm" runat="server"></form>
</body>
</html>
