''' <summary>
''' Signs a user in from the login form: the trimmed user id and the untrimmed password go to
''' ClsSecurity.FuncLogin, and an empty result only shows a message on the page. On a match, the
''' first row's user, job role, branch, bank, business date, language, company and product values
''' are copied into session keys that start with ev. Today's date in Global_asax.DateFormat and the
''' time of day are stored with them, and the browser goes to the main page. UI_MainPage treats a
''' missing evUsrId as signed out. Errors reach the error page with TTErrMsg set.
''' </summary>
Public Class UI_login
    Inherits System.Web.UI.Page

    Protected WithEvents txtUsrId As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPassword As System.Web.UI.WebControls.TextBox
    Protected WithEvents btnLogin As System.Web.UI.WebControls.Button
    Protected WithEvents lblMsg As System.Web.UI.WebControls.Label

    Private objSecurity As New WELNONO.SAM.ClsSecurity

    Private Sub btnLogin_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnLogin.Click
        Dim dsUsr As DataSet
        Dim drUsr As DataRow
        Try
            dsUsr = objSecurity.FuncLogin(txtUsrId.Text.Trim, txtPassword.Text)
            If dsUsr.Tables(0).Rows.Count = 0 Then
                lblMsg.Text = "Invalid user ID or password"
                Exit Sub
            End If
            drUsr = dsUsr.Tables(0).Rows(0)
            Session("evUsrId") = drUsr("USRID")
            Session("evJobRole") = drUsr("JOBROLE")
            Session("evLogDt") = Format(Now.Date, Global_asax.DateFormat)
            Session("evLogTime") = Now.TimeOfDay.ToString
            Session("evBrId") = drUsr("BRID")
            Session("evBrName") = drUsr("BRNAME")
            Session("evBnkName") = drUsr("BNKNAME")
            Session("evBusnsDt") = drUsr("BUSNSDT")
            Session("evBrCyId") = drUsr("CYID")
            Session("evBrDefLangId") = drUsr("DEFLANGID")
            Session("evUsrBrwLang") = drUsr("LANGID")
            Session("evCmpName") = drUsr("CMPNAME")
            Session("evPrdDesc") = drUsr("PRDDESC")
            Response.Redirect("/UI_MainPage.aspx", False)
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, "", ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

End Class
