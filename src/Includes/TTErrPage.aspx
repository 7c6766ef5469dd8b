<%@ Page Language="C#" AutoEventWireup="false" Inherits="WELNONO.TTErrPage" %>
<!DOCTYPE html>
<html>
<head><title>Error</title><link rel="stylesheet" href="/Scripts/TTStyle.css" /></head>
<body>
    <h3>An error occurred</h3>
    <p><asp:Label id="lblErrMsg" runat="server" /></p>
    <p><a href="/UI_MainPage.aspx">Main menu</a> | <a href="/UI_Logout.aspx">Logout</a></p>
</body>
</html>
