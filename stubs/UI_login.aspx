<%@ Page Language="C#" AutoEventWireup="false" Inherits="WELNONO.UI_login" %>
<%-- Sign-in stand-in: a user id from the seed signs in without a password. The build copies it to src/UI_login.aspx. --%>
<!DOCTYPE html>
<html>
<head><title>WELNONO - Sign in</title></head>
<body>
    <form id="Form1" runat="server">
        <h3>WELNONO sign-in (stand-in)</h3>
        User id: <asp:TextBox ID="txtUsrId" runat="server" />
        <asp:Button ID="btnLogin" runat="server" Text="Sign in" />
        <asp:Label ID="lblMsg" runat="server" ForeColor="Red" />
        <asp:Literal ID="litScreens" runat="server" />
    </form>
</body>
</html>
