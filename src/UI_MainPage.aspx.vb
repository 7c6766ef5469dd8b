''' <summary>
''' Builds the menu page for a signed-in user: with no evUsrId in the session it redirects to the
''' login page and stops, because Redirect with False does not end the response. Otherwise it clears
''' BtnTriggered, shows the HTML-encoded company name and user with job role, and asks OM_MainPage
''' for the MID menu's items for the session's job role. Each row becomes a list item whose link is
''' the row's stored link for type M, or else the screen URL that FnScreenUrl builds. Any exception
''' is published, saved as TTErrMsg in the session, and sent to the error page.
''' </summary>
Public Class UI_MainPage
    Inherits System.Web.UI.Page

    Protected WithEvents LBLCmpName As System.Web.UI.WebControls.Label
    Protected WithEvents lblUsr As System.Web.UI.WebControls.Label
    Protected WithEvents ulMenu As System.Web.UI.HtmlControls.HtmlGenericControl

    Private ObjOmMgr As New OM_MainPage

    ''' <summary>Lists the items of menu MID (the top menu when none) that the job role holds; a Parent click that lands here is done.</summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim dsMenu As DataSet
        Dim objLink As System.Web.UI.HtmlControls.HtmlAnchor
        Dim objItem As System.Web.UI.HtmlControls.HtmlGenericControl
        Try
            If Session("evUsrId") = "" Then
                Response.Redirect("/UI_login.aspx", False)
                Exit Sub
            End If
            Session.Remove("BtnTriggered")
            LBLCmpName.Text = Server.HtmlEncode(Session("evCmpName"))
            lblUsr.Text = Server.HtmlEncode(Session("evUsrId") & "[" & Session("evJobRole") & "]")
            dsMenu = ObjOmMgr.FnGetMenuItems(CType(Request.QueryString("MID"), String), CType(Session("evJobRole"), String))
            For Each drMenu As DataRow In dsMenu.Tables(0).Rows
                objLink = New System.Web.UI.HtmlControls.HtmlAnchor
                objLink.InnerText = drMenu("MnuName")
                If drMenu("MnuType") = "M" Then
                    objLink.HRef = drMenu("link")
                Else
                    objLink.HRef = ObjOmMgr.FnScreenUrl(drMenu)
                End If
                objItem = New System.Web.UI.HtmlControls.HtmlGenericControl("li")
                objItem.Controls.Add(objLink)
                ulMenu.Controls.Add(objItem)
            Next
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, "", ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

End Class
