<%-- Stand-in for the larger program's sign-in page, which is not part of this code: it takes a
     user code and a hospital code, keeps them in the session and returns to ReturnUrl. It checks
     nothing else. --%>
<%@ Page Language="VB" AutoEventWireup="false" CodeFile="SignIn.aspx.vb" Inherits="Stubs_SignIn" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>Sign in (stand-in)</title></head>
<body>
    <form id="form1" runat="server">
        <input id="txtUserCode" runat="server" type="text" placeholder="User code" />
        <input id="txtHoCode" runat="server" type="text" placeholder="Hospital code" />
        <input id="btnSignIn" runat="server" type="submit" value="Sign in" />
    </form>
</body>
</html>
