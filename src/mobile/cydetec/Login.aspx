<%-- Stand-in for the site's sign-in, which is not part of this project: signs in the name typed, with no password. --%>
<%@ Page Language="C#" AutoEventWireup="false" Inherits="mobile_cydetec_Login" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>Sign in</title></head>
<body>
    <form id="form1" runat="server">
        <asp:Label ID="lblLoginName" runat="server" AssociatedControlID="txtLoginName" Text="Login name" />
        <asp:TextBox ID="txtLoginName" runat="server" />
        <asp:Button ID="btnSignIn" runat="server" Text="Sign in" OnClick="btnSignIn_Click" />
    </form>
</body>
</html>
