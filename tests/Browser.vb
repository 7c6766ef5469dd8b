Imports System.Net
Imports System.Net.Http
Imports System.Text.RegularExpressions

''' <summary>A browser-like client: keeps its cookies, follows redirects, sends the page it comes from as Referer and posts forms back.</summary>
Public Class Browser
    Private ReadOnly ObjClient As HttpClient
    Private ReadOnly BaseUrl As String
    Public Url As String = ""
    Public Html As String = ""
    Public ContentType As String = ""

    Public Sub New(Site As SiteFixture)
        BaseUrl = Site.BaseUrl
        ObjClient = New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer})
    End Sub

    Public Function [Get](StrPath As String) As String
        Return Send(New HttpRequestMessage(HttpMethod.Get, BaseUrl & StrPath))
    End Function

    ''' <summary>Posts the current page's form with its fields, changed by Fields, as the given button does.</summary>
    Public Function Post(StrButton As String, ParamArray Fields() As (Name As String, Value As String)) As String
        Dim DicForm As Dictionary(Of String, String) = FormFields()
        For Each Fld In Fields
            DicForm(Fld.Name) = Fld.Value
        Next
        DicForm(StrButton) = ""
        Dim StrAction As String = WebUtility.HtmlDecode(Regex.Match(Html, "<form[^>]*action=""([^""]*)""").Groups(1).Value)
        Return Send(New HttpRequestMessage(HttpMethod.Post, New Uri(New Uri(Url), StrAction)) With {.Content = New FormUrlEncodedContent(DicForm)})
    End Function

    Private Function Send(ObjRequest As HttpRequestMessage) As String
        If Url <> "" Then ObjRequest.Headers.Referrer = New Uri(Url)
        Dim ObjResponse As HttpResponseMessage = ObjClient.SendAsync(ObjRequest).Result
        Url = ObjResponse.RequestMessage.RequestUri.ToString()
        Html = ObjResponse.Content.ReadAsStringAsync().Result
        ContentType = ObjResponse.Content.Headers.ContentType?.MediaType
        Return Html
    End Function

    Public Function FormFields() As Dictionary(Of String, String)
        Dim DicForm As New Dictionary(Of String, String)
        For Each ObjInput As Match In Regex.Matches(Html, "<input(?:[^>""]|""[^""]*"")*>")
            Dim StrName As String = Regex.Match(ObjInput.Value, "name=""([^""]*)""").Groups(1).Value
            Dim StrType As String = Regex.Match(ObjInput.Value, "type=""([^""]*)""").Groups(1).Value
            If StrName <> "" AndAlso (StrType = "hidden" OrElse StrType = "text" OrElse StrType = "password") Then
                DicForm(StrName) = WebUtility.HtmlDecode(Regex.Match(ObjInput.Value, "value=""([^""]*)""").Groups(1).Value)
            End If
        Next
        For Each ObjSelect As Match In Regex.Matches(Html, "<select name=""([^""]*)"".*?</select>", RegexOptions.Singleline)
            Dim ObjOption As Match = Regex.Match(ObjSelect.Value, "<option selected=""selected"" value=""([^""]*)""")
            If Not ObjOption.Success Then ObjOption = Regex.Match(ObjSelect.Value, "<option value=""([^""]*)""")
            If ObjOption.Success Then DicForm(ObjSelect.Groups(1).Value) = ObjOption.Groups(1).Value
        Next
        Return DicForm
    End Function

    ''' <summary>Text of the element with that id (span, td, h3 ...), or the value of the input with that id.</summary>
    Public Function Field(StrId As String) As String
        Dim ObjMatch As Match = Regex.Match(Html, "<(\w+)[^>]*\bid=""" & StrId & """[^>]*>")
        If ObjMatch.Groups(1).Value = "input" Then Return WebUtility.HtmlDecode(Regex.Match(ObjMatch.Value, "value=""([^""]*)""").Groups(1).Value)
        Return WebUtility.HtmlDecode(Regex.Match(Html.Substring(ObjMatch.Index + ObjMatch.Length), "^([^<]*)").Groups(1).Value)
    End Function

    Public Function SignIn(StrUser As String, StrPassword As String) As String
        [Get]("/UI_login.aspx")
        Return Post("btnLogin", ("txtUsrId", StrUser), ("txtPassword", StrPassword))
    End Function

    ''' <summary>A browser signed in as StrUser (password StrUser and "123") that has followed these menu links.</summary>
    Public Shared Function OnScreen(Site As SiteFixture, StrUser As String, ParamArray ArrLinks() As String) As Browser
        Dim ObjBrowser As New Browser(Site)
        ObjBrowser.SignIn(StrUser, StrUser & "123")
        ObjBrowser.Follow(ArrLinks)
        Return ObjBrowser
    End Function

    ''' <summary>Follows the menu links with these texts from the top menu.</summary>
    Public Function Follow(ParamArray ArrLinks() As String) As String
        [Get]("/UI_MainPage.aspx")
        For Each StrLink As String In ArrLinks
            Dim StrHref As String = Regex.Match(Html, "<a href=""([^""]*)"">" & Regex.Escape(StrLink) & "</a>").Groups(1).Value
            If StrHref = "" Then Throw New Exception("no menu link " & StrLink & " in " & Url)
            [Get](WebUtility.HtmlDecode(StrHref))
        Next
        Return Html
    End Function

    ''' <summary>The rows of the report that the page opens in a new window (header row first), or Nothing when it opens none.</summary>
    Public Function Report() As List(Of String())
        Dim StrUrl As String = Regex.Match(Html, "window\.open\('([^']*)'").Groups(1).Value
        If StrUrl = "" Then Return Nothing
        Dim StrReport As String = New HttpClient().GetStringAsync(BaseUrl & StrUrl).Result
        Return Regex.Matches(StrReport, "<tr>(.*?)</tr>").Select(Function(Row) Regex.Matches(Row.Groups(1).Value, "<t[hd]>([^<]*)</t[hd]>").Select(Function(Cell) WebUtility.HtmlDecode(Cell.Groups(1).Value)).ToArray()).ToList()
    End Function

    ''' <summary>The messages that the page shows through FnDispMsg or FnDispMsg1.</summary>
    Public Function Messages() As String
        Return Regex.Match(Html, "FnDispMsg1?\('([^']*)'").Groups(1).Value
    End Function
End Class
