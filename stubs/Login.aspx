<%-- Stand-in for the hospital's sign-in page, which is not part of this project: takes any non-empty user name
     into the session (the key GenFunction.CheckSession reads) and returns to ReturnUrl. No passwords, no users. --%>
<%@ Page Language="vb" %>
<script runat="server">
    Protected Sub btnLogin_Click(sender As Object, e As EventArgs)
        If txtUserName.Text.Trim = "" Then
            lblMessage.Text = "Enter a user name."
        Else
            Session("UserName") = txtUserName.Text.Trim
            Response.Redirect(If(Request("ReturnUrl"), "~/"))
        End If
    End Sub
</script>
<!doctype html>
<html>
<head><title>Sign in</title></head>
<body>
    <form id="form1" runat="server">
        User name <asp:TextBox ID="txtUserName" runat="server" />
        <asp:Button ID="btnLogin" runat="server" Text="Sign in" OnClick="btnLogin_Click" />
        <asp:Label ID="lblMessage" runat="server" ForeColor="Red" />
    </form>
</body>
</html>
