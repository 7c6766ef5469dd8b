Imports System.Diagnostics
Imports System.Net
Imports System.Net.Http
Imports System.Net.Sockets
Imports Microsoft.Data.Sqlite
Imports Xunit

''' <summary>Starts the site as the README does (start.sh) on a free loopback port and a fresh database; stops it afterwards.</summary>
Public Class SiteFixture
    Implements IDisposable

    Public ReadOnly Root As String
    Public ReadOnly BaseUrl As String
    Private ReadOnly ObjProcess As Process

    Public Sub New()
        ' Four levels up from the test binaries' folder is the folder holding start.sh and src.
        Root = IO.Path.GetFullPath(IO.Path.Combine(AppContext.BaseDirectory, "../../../.."))
        Dim StrDb As String = IO.Path.Combine(Root, "src/App_Data/WELNONO.db")
        ' Deleting the file makes every run start on a database the site builds anew.
        If IO.File.Exists(StrDb) Then IO.File.Delete(StrDb)
        ' Port 0 lets the system pick a free port. The listener is stopped before start.sh binds
        ' to that port.
        Dim ObjListener As New TcpListener(IPAddress.Loopback, 0)
        ObjListener.Start()
        Dim IntPort As Integer = CType(ObjListener.LocalEndpoint, IPEndPoint).Port
        ObjListener.Stop()
        BaseUrl = "http://127.0.0.1:" & IntPort
        ' Output and error are redirected and then read in the background, so the child does not
        ' stall on a full pipe.
        ObjProcess = Process.Start(New ProcessStartInfo("bash", $"start.sh {IntPort}") With {.WorkingDirectory = Root, .RedirectStandardOutput = True, .RedirectStandardError = True})
        ObjProcess.BeginOutputReadLine()
        ObjProcess.BeginErrorReadLine()
        Using ObjClient As New HttpClient
            ' Polls the login page every half second for up to 180 seconds. Connection errors
            ' while the site is starting are swallowed, but a process that has exited fails at
            ' once.
            Dim DtEnd As DateTime = Now.AddSeconds(180)
            Do
                Try
                    If ObjClient.GetAsync(BaseUrl & "/UI_login.aspx").Result.StatusCode = HttpStatusCode.OK Then Exit Do
                Catch
                End Try
                If Now > DtEnd OrElse ObjProcess.HasExited Then Throw New Exception("the site did not start")
                Threading.Thread.Sleep(500)
            Loop
        End Using
        ' Signs in once as admin before any test uses the site; the result is not checked.
        Call New Browser(Me).SignIn("admin", "admin123")
    End Sub

    ''' <summary>Rows of a query on the site's database.</summary>
    Public Function Query(StrSql As String, ParamArray ArrParams() As Object) As List(Of Object())
        Dim LstRows As New List(Of Object())
        ' A new connection for each call. ReadWrite lets tests run UPDATEs but fails if the
        ' database file is missing.
        Using ObjConn As New SqliteConnection("Mode=ReadWrite;Data Source=" & IO.Path.Combine(Root, "src/App_Data/WELNONO.db"))
            ObjConn.Open()
            Dim ObjCmd As SqliteCommand = ObjConn.CreateCommand()
            ObjCmd.CommandText = StrSql
            For IntCnt As Integer = 0 To ArrParams.Length - 1
                ' Parameters are named @p0, @p1 and so on, in the order they are passed.
                ObjCmd.Parameters.AddWithValue("@p" & IntCnt, ArrParams(IntCnt))
            Next
            Using ObjReader As SqliteDataReader = ObjCmd.ExecuteReader()
                While ObjReader.Read()
                    ' A VB array bound is the last index, so this makes FieldCount slots.
                    Dim ArrRow(ObjReader.FieldCount - 1) As Object
                    ObjReader.GetValues(ArrRow)
                    LstRows.Add(ArrRow)
                End While
            End Using
        End Using
        Return LstRows
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Asks the process to stop with SIGTERM first, then after 20 seconds kills it and its
        ' child processes.
        Process.Start("kill", "-TERM " & ObjProcess.Id).WaitForExit()
        If Not ObjProcess.WaitForExit(20000) Then ObjProcess.Kill(True)
    End Sub
End Class

''' <summary>
''' Every class marked Collection("Site") shares this one fixture, so one site and one database, and
''' xUnit runs those classes one after another, not in parallel.
''' </summary>
<CollectionDefinition("Site")>
Public Class SiteCollection
    Implements ICollectionFixture(Of SiteFixture)
End Class
