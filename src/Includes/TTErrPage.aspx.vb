Public Class TTErrPage
    Inherits System.Web.UI.Page

    Protected WithEvents lblErrMsg As System.Web.UI.WebControls.Label

    ''' <summary>Shows the message that the failing page left in Session("TTErrMsg").</summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lblErrMsg.Text = Server.HtmlEncode(CType(Session("TTErrMsg"), String))
    End Sub

End Class
