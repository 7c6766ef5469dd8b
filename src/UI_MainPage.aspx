<%@ Page Language="C#" AutoEventWireup="false" Inherits="WELNONO.UI_MainPage" %>
<!DOCTYPE html>
<html>
<head><title>Main Menu</title><link rel="stylesheet" href="/Scripts/TTStyle.css" /></head>
<body>
    <table class="header">
        <tr><td><asp:Label id="LBLCmpName" runat="server" CssClass="company" /></td><td><asp:Label id="lblUsr" runat="server" /></td></tr>
    </table>
    <ul id="ulMenu" runat="server"></ul>
    <p><a href="/UI_Logout.aspx">Logout</a></p>
</body>
</html>
