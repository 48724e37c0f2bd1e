' Stand-in for the larger program's sign-in: it puts the user code and hospital code it is given
' into Session("UserCode") and Session("HoCode") and returns to ReturnUrl. It checks nothing else.
Partial Class Stubs_SignIn
    Inherits System.Web.UI.Page

    Protected Sub btnSignIn_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSignIn.ServerClick
        If Trim(txtUserCode.Value) = "" Then Exit Sub
        Session("UserCode") = Trim(txtUserCode.Value)
        Session("HoCode") = Trim(txtHoCode.Value)
        Response.Redirect(If(Request("ReturnUrl"), "/src/BloodRequest.aspx"))
    End Sub
End Class
