<%@ Page Language="C#" AutoEventWireup="false" Inherits="WELNONO.UI_login" %>
<!DOCTYPE html>
<html>
<head><title>Sign in</title><link rel="stylesheet" href="/Scripts/TTStyle.css" /></head>
<body>
<form id="Form1" method="post" runat="server">
    <h3>Sign in</h3>
    <table class="fields">
        <tr><td>User ID</td><td><asp:TextBox id="txtUsrId" runat="server" /></td></tr>
        <tr><td>Password</td><td><asp:TextBox id="txtPassword" runat="server" TextMode="Password" /></td></tr>
        <tr><td></td><td><asp:Button id="btnLogin" runat="server" Text="Sign in" /></td></tr>
    </table>
    <asp:Label id="lblMsg" runat="server" CssClass="error" />
</form>
</body>
</html>
