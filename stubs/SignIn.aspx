<%@ Page Language="VB" %>
<%-- Stand-in for the larger application's sign-in, which is not part of this project. It puts the
     user and hospital codes it is given into the session and goes back to the page asked for
     (ReturnUrl); it asks for no password. The start command places it in the site as
     ~/SignIn.aspx, the page that the setting SignInPage names. --%>
<script runat="server">
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs)
        If Not String.IsNullOrEmpty(Request("UserCode")) Then
            Session("UserCode") = Request("UserCode")
            Session("HoCode") = Request("HoCode")
            Response.Redirect(If(String.IsNullOrEmpty(Request("ReturnUrl")), "~/", Request("ReturnUrl")))
        End If
    End Sub
</script>
<!DOCTYPE html>
<html>
<head><title>Sign in</title></head>
<body>
    <form method="get">
        User code <input name="UserCode" /> Hospital code <input name="HoCode" />
        <input type="hidden" name="ReturnUrl" value="<%= HttpUtility.HtmlAttributeEncode(Request("ReturnUrl")) %>" />
        <input type="submit" value="Sign in" />
    </form>
</body>
</html>
