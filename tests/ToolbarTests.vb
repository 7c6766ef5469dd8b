Imports Xunit

''' <summary>The toolbar on the three screens: Execute, the conditions, the warning and its override, Clear, Print.</summary>
<Collection("Site")>
Public Class ToolbarTests
    Private ReadOnly Site As SiteFixture

    Public Sub New(Site As SiteFixture)
        Me.Site = Site
    End Sub

    ''' <summary>
    ''' Joins each report row with "|" so a whole report compares as one string array.
    ''' </summary>
    Private Shared Function Rows(LstRows As List(Of String())) As String()
        Return LstRows.Select(Function(Row) String.Join("|", Row)).ToArray()
    End Function

    <Fact>
    Public Sub ExecuteOpensTheReportComputedFromTheData()
        Dim ObjBrowser As Browser = Browser.OnScreen(Site, "admin", "FAS Reports", "FAS Ledger Report")
        ' ToolTxt E with btnToolHidden is Execute. Balance is debit minus credit: 6100.00 -
        ' 1200.00 = 4900.00, and 1000.00 - 11000.00 = -10000.00. Heads 3001 and 4001 fall outside
        ' 1001 to 2001.
        ObjBrowser.Post("btnToolHidden", ("ToolTxt", "E"), ("CBOFromMonth", "01"), ("TXTFromYear", "2026"), ("CBOToMonth", "03"), ("TXTToYear", "2026"), ("TXTFromHeadCode", "1001"), ("TXTToHeadCode", "2001"))
        Assert.Equal({"Head Code|Head Name|Debit|Credit|Balance", "1001|Cash in Hand|6100.00|1200.00|4900.00", "1002|Balances with Banks|10000.00|0.00|10000.00",
                      "2001|Savings Deposits|1000.00|11000.00|-10000.00"}, Rows(ObjBrowser.Report()))
        ' Post starts from the fields of the page the last post returned, so only the changes are
        ' given: one month, one head and branch BR002 leave 900.00 of cash.
        ObjBrowser.Post("btnToolHidden", ("ToolTxt", "E"), ("CBOToMonth", "01"), ("TXTToHeadCode", "1001"), ("TXTBrID", "BR002"))
        Assert.Equal({"Head Code|Head Name|Debit|Credit|Balance", "1001|Cash in Hand|900.00|0.00|900.00"}, Rows(ObjBrowser.Report()))

        ' The clerk's job role also reaches this screen. The sub ledgers add up to the ledger
        ' totals: S01 5800.00 + S02 300.00 = 6100.00 debit for 1001, and S10 7000.00 + S11 4000.00
        ' = 11000.00 credit for 2001.
        ObjBrowser = Browser.OnScreen(Site, "clerk", "FAS Reports", "Sub Ledger Report")
        ObjBrowser.Post("btnToolHidden", ("ToolTxt", "E"), ("CBOFromMonth", "01"), ("TXTFromYear", "2026"), ("CBOToMonth", "03"), ("TXTToYear", "2026"), ("TXTFromHeadCode", "1001"), ("TXTToHeadCode", "2001"))
        Assert.Equal({"Head Code|Head Name|Sub Ledger|Debit|Credit|Balance", "1001|Cash in Hand|S01|5800.00|1200.00|4600.00", "1001|Cash in Hand|S02|300.00|0.00|300.00",
                      "1002|Balances with Banks|S01|10000.00|0.00|10000.00", "2001|Savings Deposits|S10|1000.00|7000.00|-6000.00", "2001|Savings Deposits|S11|0.00|4000.00|-4000.00"}, Rows(ObjBrowser.Report()))

        ObjBrowser = Browser.OnScreen(Site, "admin", "Sample Reports", "Sample Report")
        ' Same January trial balance as the CSV export test, shown here with two decimals.
        ObjBrowser.Post("btnToolHidden", ("ToolTxt", "E"), ("CBOOptionType", "TRIALBAL"), ("TTDFromDate", "01/01/2026"), ("TTDToDate", "31/01/2026"))
        Assert.Equal({"Head Code|Head Name|Debit|Credit", "1001|Cash in Hand|5300.00|0.00", "1002|Balances with Banks|10000.00|0.00", "2001|Savings Deposits|0.00|7000.00"}, Rows(ObjBrowser.Report()))
        ' TTDToDate is emptied from the previous post and the loan report uses the as-on date.
        ' Product PL leaves only LN001, where 50000.00 - 10000.00 = 40000.00 outstanding.
        ObjBrowser.Post("btnToolHidden", ("ToolTxt", "E"), ("CBOOptionType", "LOANCONS"), ("TTDToDate", ""), ("TTDAsOnDate", "30/06/2026"), ("TXTPrdID", "PL"))
        Assert.Equal({"Account ID|Product ID|Customer|Disbursed|Repaid|Outstanding", "LN001|PL|Asha Rao|50000.00|10000.00|40000.00"}, Rows(ObjBrowser.Report()))
    End Sub

    <Fact>
    Public Sub EachConditionRejectsItsOwnCase()
        Dim ObjBrowser As Browser = Browser.OnScreen(Site, "admin", "FAS Reports", "FAS Ledger Report")
        ' All failed conditions come back together in one VALIDATIONS block, the branch check
        ' first. No report opens, and the toolbar is rebuilt in mode N.
        ObjBrowser.Post("btnToolHidden", ("ToolTxt", "E"), ("TXTFromYear", "26"), ("TXTToYear", "2026"), ("CBOToMonth", "03"), ("TXTBrID", "BR999"))
        Assert.Equal("<ERRMSG><VALIDATIONS><MSG>Branch ID BR999 does not exist</MSG><MSG>From Month is required</MSG><MSG>From Year must be a year of four digits</MSG></VALIDATIONS></ERRMSG>", ObjBrowser.Messages())
        Assert.Null(ObjBrowser.Report())
        Assert.Contains("objTB.Build('N');objTB.fnChangeTBBtn('N');", ObjBrowser.Html)
        ' To Month 03 and To Year 2026 stay from the page, so From 04/2026 comes after To 03/2026.
        ' The reversed head codes add a second message.
        ObjBrowser.Post("btnToolHidden", ("ToolTxt", "E"), ("CBOFromMonth", "04"), ("TXTFromYear", "2026"), ("TXTBrID", ""), ("TXTFromHeadCode", "2001"), ("TXTToHeadCode", "1001"))
        Assert.Equal("<ERRMSG><VALIDATIONS><MSG>From Month From Year must not be after To Month To Year</MSG><MSG>From Head Code must not be after To Head Code</MSG></VALIDATIONS></ERRMSG>", ObjBrowser.Messages())

        ObjBrowser = Browser.OnScreen(Site, "admin", "Sample Reports", "Sample Report")
        ' 31/02/2026 is not a real date, so it fails the dd/MM/yyyy check, and the missing option
        ' type is reported with it.
        ObjBrowser.Post("btnToolHidden", ("ToolTxt", "E"), ("TTDFromDate", "31/02/2026"))
        Assert.Equal("<ERRMSG><VALIDATIONS><MSG>Option Type is required</MSG><MSG>FromDate must be a date in the format dd/MM/yyyy</MSG></VALIDATIONS></ERRMSG>", ObjBrowser.Messages())
        ' A from date after the to date is the only failure here.
        ObjBrowser.Post("btnToolHidden", ("ToolTxt", "E"), ("CBOOptionType", "TRIALBAL"), ("TTDFromDate", "01/03/2026"), ("TTDToDate", "01/01/2026"))
        Assert.Equal("<ERRMSG><VALIDATIONS><MSG>FromDate must not be after ToDate</MSG></VALIDATIONS></ERRMSG>", ObjBrowser.Messages())
    End Sub

    <Fact>
    Public Sub WarningPastTheBusinessDateOpensTheReportOnYesAndNoneOnNo()
        Dim ObjBrowser As Browser = Browser.OnScreen(Site, "admin", "FAS Reports", "FAS Ledger Report")
        ' December 2026 runs past BR001's business date of 30/11/2026. That gives a warning with a
        ' yes/no prompt, and no report opens until it is answered.
        ObjBrowser.Post("btnToolHidden", ("ToolTxt", "E"), ("CBOFromMonth", "01"), ("TXTFromYear", "2026"), ("CBOToMonth", "12"), ("TXTToYear", "2026"))
        Assert.StartsWith("<ERRMSG><WARNINGS><MSG>The period runs past the business date 30/11/2026 of branch BR001.", ObjBrowser.Messages())
        Assert.Contains("'yesno', 'Alert'", ObjBrowser.Html)
        Assert.Null(ObjBrowser.Report())
        ' Answering No through btnHdnErrMsg opens nothing, sets ToolTxt to Z and resets the
        ' toolbar to mode N.
        ObjBrowser.Post("btnHdnErrMsg", ("HdnErrMsgvalue", "N"))
        Assert.Null(ObjBrowser.Report())
        Assert.Equal("Z", ObjBrowser.Field("ToolTxt"))
        Assert.Contains("objTB.Build('N');objTB.fnChangeTBBtn('N');", ObjBrowser.Html)

        ObjBrowser = Browser.OnScreen(Site, "admin", "Sample Reports", "Sample Report")
        ' An as-on date past the business date warns the same way on the sample report.
        ObjBrowser.Post("btnToolHidden", ("ToolTxt", "E"), ("CBOOptionType", "LOANCONS"), ("TTDAsOnDate", "31/12/2026"))
        Assert.Null(ObjBrowser.Report())
        ' Answering Yes runs the held request, and all three loans appear after the header.
        ObjBrowser.Post("btnHdnErrMsg", ("HdnErrMsgvalue", "Y"))
        Assert.Equal({"LN001", "LN002", "LN003"}, ObjBrowser.Report().Skip(1).Select(Function(Row) Row(0)))
    End Sub

    <Fact>
    Public Sub ClearEmptiesTheFieldsAndPrintRecordsItOrProducesTheReport()
        Dim ObjBrowser As Browser = Browser.OnScreen(Site, "admin", "FAS Reports", "Sub Ledger Report")
        ' Rows are counted before the test because the database is shared and other tests also add
        ' audit rows.
        Dim IntAudits As Integer = Site.Query("SELECT 1 FROM AUDITTRAIL WHERE MNUID = 'MNU102' AND ACTION IN ('Clear', 'Print')").Count
        ' Print on the sub ledger screen opens no report.
        ObjBrowser.Post("btnToolHidden", ("ToolTxt", "P"), ("CBOFromMonth", "01"), ("TXTFromYear", "2026"))
        Assert.Null(ObjBrowser.Report())
        ObjBrowser.Post("btnToolHidden", ("ToolTxt", "L"), ("TXTBrID", "BR002"), ("TXTFromHeadCode", "1001"))
        ' Clear empties the text fields and leaves the month list with no value selected.
        Assert.Equal({"", "", "", ""}, {ObjBrowser.Field("TXTBrID"), ObjBrowser.Field("TXTFromYear"), ObjBrowser.Field("TXTFromHeadCode"), ObjBrowser.FormFields()("CBOFromMonth")})
        ' One row for Print and one for Clear, both under MNU102.
        Assert.Equal(IntAudits + 2, Site.Query("SELECT 1 FROM AUDITTRAIL WHERE MNUID = 'MNU102' AND ACTION IN ('Clear', 'Print')").Count)

        ObjBrowser = Browser.OnScreen(Site, "admin", "Sample Reports", "Sample Report")
        ' On the sample report, Print produces the report itself, filtered here to account LN002.
        ObjBrowser.Post("btnToolHidden", ("ToolTxt", "P"), ("CBOOptionType", "LOANCONS"), ("TTDAsOnDate", "30/06/2026"), ("TXTAcctID", "LN002"))
        Assert.Equal({"Account ID|Product ID|Customer|Disbursed|Repaid|Outstanding", "LN002|HL|Vikram Shah|200000.00|0.00|200000.00"}, Rows(ObjBrowser.Report()))
    End Sub
End Class
