Public Class UI_Logout
    Inherits System.Web.UI.Page

    ''' <summary>Ends the session and goes back to the login page.</summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Session.Abandon()
        Response.Redirect("/UI_login.aspx", False)
    End Sub

End Class
