<%@ Page Language="vb" AutoEventWireup="true" Inherits="AspNetMaker9_Travel_System_Centralized" %>
<script runat="server">
Dim sMessage As String = ""

' Log the user in and go back to the page that was asked for
Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs)
    Language = New cLanguage(Nothing)
    If ew_Post("username") = "" Then Return
    Conn = New cConnection
    Security = New cAdvancedSecurity(Nothing)
    Dim bValid As Boolean = Security.ValidateUser(ew_Post("username"), ew_Post("password"))
    Conn.Dispose()
    If bValid Then Response.Redirect(IIf(Security.LastUrl <> "", Security.LastUrl, "Companylist.aspx"))
    sMessage = Language.Phrase("InvalidUidPwd")
End Sub
</script>
<html>
<head><meta http-equiv="Content-Type" content="text/html; charset=utf-8" /><title><%= Language.Phrase("Login") %></title></head>
<body>
<p class="ewErrorMessage"><%= sMessage %></p>
<form method="post" action="login.aspx">
<%= Language.Phrase("UserName") %> <input type="text" name="username" value="<%= ew_HtmlEncode(ew_Post("username")) %>" /><br />
<%= Language.Phrase("Password") %> <input type="password" name="password" /><br />
<input type="submit" value="<%= Language.Phrase("LoginBtn") %>" />
</form>
</body>
</html>
