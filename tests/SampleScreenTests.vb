Imports Xunit

''' <summary>The sample screen's branch lookup and report export.</summary>
<Collection("Site")>
Public Class SampleScreenTests
    Private ReadOnly Site As SiteFixture

    Public Sub New(Site As SiteFixture)
        Me.Site = Site
    End Sub

    <Fact>
    Public Sub BranchLookupFillsTheNameAndAnUnknownBranchGivesTheMessage()
        Dim ObjBrowser As Browser = Browser.OnScreen(Site, "admin", "Sample Reports", "Sample Report")
        ' Changing the branch clicks the hidden button to post back, so the test posts btnHidden
        ' directly as that click would.
        Assert.Contains("id=""TXTBrID"" onchange=""document.getElementById(&#39;btnHidden&#39;).click()""", ObjBrowser.Html)
        ObjBrowser.Post("btnHidden", ("TXTBrID", "BR002"))
        ' A known branch fills the name field beside it and shows no message.
        Assert.Equal("Riverside", ObjBrowser.Field("DTXTBrID"))
        Assert.Equal("", ObjBrowser.Messages())
        ObjBrowser.Post("btnHidden", ("TXTBrID", "BR009"))
        ' An unknown branch is reported as a validation in the ERRMSG XML.
        Assert.Equal("<ERRMSG><VALIDATIONS><MSG>Branch ID BR009 does not exist</MSG></VALIDATIONS></ERRMSG>", ObjBrowser.Messages())
    End Sub

    <Fact>
    Public Sub ExportDownloadsTheReportAsCsvExcelOrHtmlAndNoRowsGiveTheMessage()
        Dim ObjBrowser As Browser = Browser.OnScreen(Site, "admin", "Sample Reports", "Sample Report")
        ' Auto-generate answers with the file itself, not a page, so Html holds the CSV text.
        ' Amounts there have no decimals, unlike the 5300.00 of the on-screen report.
        ObjBrowser.Post("btnAutoGenerate", ("CBOOptionType", "TRIALBAL"), ("TTDFromDate", "01/01/2026"), ("TTDToDate", "31/01/2026"))
        Assert.Equal("text/csv", ObjBrowser.ContentType)
        Assert.Equal("Head Code,Head Name,Debit,Credit" & vbLf & "1001,Cash in Hand,5300,0" & vbLf & "1002,Balances with Banks,10000,0" & vbLf & "2001,Savings Deposits,0,7000",
                     ObjBrowser.Html.Replace(vbCr, "").Trim())

        ObjBrowser = Browser.OnScreen(Site, "admin", "Sample Reports", "Sample Report")
        ObjBrowser.Post("btnAutoGenerate", ("CBOOptionType", "LOANCONS"), ("TTDAsOnDate", "30/06/2026"))
        Assert.Equal("application/vnd.ms-excel", ObjBrowser.ContentType)
        ' The Excel export is an HTML table sent with the Excel content type, headed by the report
        ' name and the branch.
        Assert.Contains("Loan ConsolidationHead Office (BR001)", ObjBrowser.Html)
        Assert.Matches("<td>LN001</td><td>PL</td><td>Asha Rao</td><td>50000</td><td>10000</td><td>40000</td>\s*</tr><tr>\s*<td>LN002</td>", ObjBrowser.Html)

        ObjBrowser = Browser.OnScreen(Site, "admin", "Sample Reports", "Sample Report")
        ' The format is changed after the screen has loaded and takes effect, so the site reads
        ' REPORTDEF when the button is posted. Finally puts AUTOEXCEL back because every test
        ' class shares this database.
        Site.Query("UPDATE REPORTDEF SET FORMAT = 'AUTOPDF' WHERE RPTID = 'LOANCONS'")
        Try
            ObjBrowser.Post("btnAutoGenerate", ("CBOOptionType", "LOANCONS"), ("TTDAsOnDate", "30/06/2026"))
        Finally
            Site.Query("UPDATE REPORTDEF SET FORMAT = 'AUTOEXCEL' WHERE RPTID = 'LOANCONS'")
        End Try
        Assert.Equal("text/html", ObjBrowser.ContentType)
        Assert.Contains("<td>LN001</td>", ObjBrowser.Html)

        ObjBrowser = Browser.OnScreen(Site, "admin", "Sample Reports", "Sample Report")
        ' When no rows match, no file is sent: the page comes back as HTML with a PROCESS message
        ' shown through FnDispMsg1.
        ObjBrowser.Post("btnAutoGenerate", ("CBOOptionType", "LOANCONS"), ("TTDAsOnDate", "30/06/2025"))
        Assert.Equal("text/html", ObjBrowser.ContentType)
        Assert.Equal("<ERRMSG><PROCESS><MSG>No rows for the conditions given</MSG></PROCESS></ERRMSG>", ObjBrowser.Messages())
        Assert.Contains("FnDispMsg1(", ObjBrowser.Html)
    End Sub
End Class
