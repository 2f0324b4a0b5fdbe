<%@ Page AutoEventWireup="false" Inherits="CydeTec_Login" %>
<%-- Stand-in for the program's sign-in, which is not part of this code: it checks the user name and password against the credentials in web.config. --%>
<!DOCTYPE html>
<html>
<head runat="server"><title>Sign in</title></head>
<body>
    <form id="form1" runat="server">
        <asp:Login ID="Login1" runat="server" />
    </form>
</body>
</html>
