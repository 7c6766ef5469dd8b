Imports Mono.Data.Sqlite

Namespace DAL_WELNONO
    ''' <summary>
    ''' Data access of the application: every statement goes through here with its values as parameters.
    ''' The database file (setting DB_FILE) is made from App_Data/WELNONO.sql when it is missing.
    ''' </summary>
    Public Class clsWELNONO

        ''' <summary>
        ''' Shared by all instances, so the check and creation of the database file run for one
        ''' request at a time.
        ''' </summary>
        Private Shared ObjLock As New Object

#Region "Connection"
        Private Function FnOpenConnection() As SqliteConnection
            ' DB_FILE is a path relative to the site root.
            Dim StrDbFile As String = FnMapPath(System.Configuration.ConfigurationManager.AppSettings("DB_FILE"))
            Try
                ' Only the existence check and the creation are locked; opening the working
                ' connection below is not.
                SyncLock ObjLock
                    If Not IO.File.Exists(StrDbFile) Then
                        ' Opening a connection to a missing path makes SQLite create an empty
                        ' file, which the script then fills.
                        Dim ObjNewConn As New SqliteConnection("Data Source=" & StrDbFile)
                        ObjNewConn.Open()
                        ' The whole WELNONO.sql script runs as a single command.
                        Using ObjCmd As New SqliteCommand(IO.File.ReadAllText(FnMapPath("App_Data/WELNONO.sql")), ObjNewConn)
                            ObjCmd.ExecuteNonQuery()
                        End Using
                        ObjNewConn.Close()
                    End If
                End SyncLock
                ' The caller owns the returned open connection and must dispose it; both statement
                ' methods do this with Using.
                Dim ObjConn As New SqliteConnection("Data Source=" & StrDbFile)
                ObjConn.Open()
                Return ObjConn
            Catch
                Throw
            End Try
        End Function

        Private Function FnMapPath(ByVal StrPath As String) As String
            Return IO.Path.Combine(System.Web.HttpRuntime.AppDomainAppPath, StrPath)
        End Function

        Private Function FnCommand(ByVal ObjConn As SqliteConnection, ByVal StrSql As String, ByVal ArrParams() As Object) As SqliteCommand
            Dim ObjCmd As New SqliteCommand(StrSql, ObjConn)
            For IntCnt As Integer = 0 To ArrParams.Length - 1
                ObjCmd.Parameters.AddWithValue("@p" & IntCnt, IIf(ArrParams(IntCnt) Is Nothing, DBNull.Value, ArrParams(IntCnt)))
            Next
            Return ObjCmd
        End Function
#End Region

#Region "Statements"
        ''' <summary>Runs a query; its values are @p0, @p1 ... in the order given.</summary>
        Public Function FnGetDataSet(ByVal StrSql As String, ByVal ParamArray ArrParams() As Object) As DataSet
            Dim dsResult As New DataSet
            Try
                ' The connection closes when the Using ends, after Fill has read every row into
                ' memory.
                Using ObjConn As SqliteConnection = FnOpenConnection()
                    Using ObjAdapter As New SqliteDataAdapter(FnCommand(ObjConn, StrSql, ArrParams))
                        ObjAdapter.Fill(dsResult)
                    End Using
                End Using
                Return dsResult
            Catch
                Throw
            End Try
        End Function

        ''' <summary>Runs a statement; its values are @p0, @p1 ... in the order given.</summary>
        Public Function FnExecute(ByVal StrSql As String, ByVal ParamArray ArrParams() As Object) As Integer
            Try
                Using ObjConn As SqliteConnection = FnOpenConnection()
                    ' Returns the number of rows the statement changed; the Using closes the
                    ' connection after that value is taken.
                    Return FnCommand(ObjConn, StrSql, ArrParams).ExecuteNonQuery()
                End Using
            Catch
                Throw
            End Try
        End Function
#End Region

    End Class
End Namespace
