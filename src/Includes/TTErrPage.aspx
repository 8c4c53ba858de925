<%@ Page Language="C#" AutoEventWireup="false" Inherits="WELNONO.TTErrPage" %>
<!DOCTYPE html>
<html>
<head><title>Error</title></head>
<body>
    <form id="Form1" runat="server">
        <h3>The page could not complete the request</h3>
        <asp:Label ID="lblErrMsg" runat="server" />
        <p><a href="/UI_login.aspx">Sign in</a></p>
    </form>
</body>
</html>
