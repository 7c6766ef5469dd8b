Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>Parent, Close and GetIt.</summary>
<Collection("Site")>
Public Class NavigationTests
    Private ReadOnly Site As SiteFixture

    Public Sub New(Site As SiteFixture)
        Me.Site = Site
    End Sub

    ''' <summary>Goes where the page's FnLinkUp sends the browser.</summary>
    Private Shared Sub FollowLinkUp(ObjBrowser As Browser)
        ' Takes the first FnLinkUp('...') argument in the page's script and loads that path in the
        ' same browser.
        ObjBrowser.Get(Regex.Match(ObjBrowser.Html, "FnLinkUp\('([^']*)'\)").Groups(1).Value)
    End Sub

    <Fact>
    Public Sub ParentLandsOnTheScreensMenuAndCloseOnTheTopMenu()
        ' Parent from the ledger report should land on the menu that holds it, MNUFAS, which also
        ' lists the Sub Ledger Report.
        Dim ObjBrowser As Browser = Browser.OnScreen(Site, "admin", "FAS Reports", "FAS Ledger Report")
        ObjBrowser.Post("BtnParent")
        FollowLinkUp(ObjBrowser)
        Assert.EndsWith("/UI_MainPage.aspx?MID=MNUFAS", ObjBrowser.Url)
        Assert.Contains(">Sub Ledger Report</a>", ObjBrowser.Html)
        ' Follow always starts again from the top menu, so the path is given in full.
        ObjBrowser.Follow("FAS Reports", "Sub Ledger Report")
        Assert.Equal("Sub Ledger Report", ObjBrowser.Field("LTXTPGCaption"))
        Assert.Equal("", ObjBrowser.Messages())

        ' Close goes past the screen's own menu to the top menu MNU000.
        ObjBrowser.Post("BtnClose")
        FollowLinkUp(ObjBrowser)
        Assert.EndsWith("/UI_MainPage.aspx?MID=MNU000", ObjBrowser.Url)
        Assert.Contains(">FAS Reports</a>", ObjBrowser.Html)
        Assert.Contains(">Sample Reports</a>", ObjBrowser.Html)

        ' A fresh sign-in puts the browser on the sample report, whose Parent is a different menu,
        ' MNURPT.
        ObjBrowser = Browser.OnScreen(Site, "admin", "Sample Reports", "Sample Report")
        ObjBrowser.Post("BtnParent")
        FollowLinkUp(ObjBrowser)
        Assert.EndsWith("/UI_MainPage.aspx?MID=MNURPT", ObjBrowser.Url)
    End Sub

    <Fact>
    Public Sub GetItGoesToTheScreenOfTheAcronymAndStaysForAnUnknownOne()
        Dim ObjBrowser As Browser = Browser.OnScreen(Site, "admin", "FAS Reports", "FAS Ledger Report")
        ' An unknown acronym makes FnGetItCommon return Nothing, so the page stays on the current
        ' screen (MNU101) and puts focus back in the GetIt box.
        ObjBrowser.Post("btnGetIt", ("txtGetIt", "nope"))
        Assert.Contains("MID=MNU101", ObjBrowser.Url)
        Assert.Contains("document.getElementById('txtGetIt').focus()", ObjBrowser.Html)

        ' A known acronym with nothing after it gives a plain URL in PageType, so the browser is
        ' redirected to the screen itself.
        ObjBrowser.Post("btnGetIt", ("txtGetIt", "fslg"))
        Assert.Contains("/UL_FAS_subLdgr_Rpt.aspx?ACR=LEP&MID=MNU102&SCR=SCR102&MPT=", ObjBrowser.Url)
        Assert.Equal("Sub Ledger Report", ObjBrowser.Field("LTXTPGCaption"))
    End Sub

    <Fact>
    Public Sub GetItWithModeExecuteAndKeyValuesRunsTheSampleReport()
        Dim ObjBrowser As Browser = Browser.OnScreen(Site, "admin", "FAS Reports", "FAS Ledger Report")
        ' Split on ";" this gives acronym srpt, mode E and three key values; with more than the
        ' acronym, FnGetItCommon writes a window.open script instead of a URL when ScrType is EV
        ' or N.
        ObjBrowser.Post("btnGetIt", ("txtGetIt", "srpt;E;BR001;01/03/2026;TRIALBAL"))
        Dim StrUrl As String = Regex.Match(ObjBrowser.Html, "<script language='javascript'>window\.open\('([^']*)','GetIt'\)</script>").Groups(1).Value
        Assert.StartsWith("/UL_SampleReport_Rpt.aspx?ACR=LEP&MID=MNU201&SCR=SCR201", StrUrl)
        ' The opened screen takes the key values: the date lands in TTDFromDate and the report
        ' runs for TRIALBAL.
        ObjBrowser.Get(StrUrl)
        Assert.Equal("01/03/2026", ObjBrowser.Field("TTDFromDate"))
        Assert.Equal({"Head Code", "1001", "1002", "2001", "3001", "4001"}, ObjBrowser.Report().Select(Function(Row) Row(0)))
        ' Row 0 is the header, so index 1 is the first data row.
        Assert.Equal({"1001", "Cash in Hand", "800.00", "0.00"}, ObjBrowser.Report()(1))
    End Sub
End Class
