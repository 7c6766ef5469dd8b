Namespace Global.WELNONOFRW.FRW.TTErrorHandler
    ''' <summary>Created by every page; the error handling itself is in ExceptionManager and TTException.</summary>
    Public Class ErrorHandler
    End Class

    Public Class ExceptionManager
        ''' <summary>Logs an exception to the file named by the setting ERROR_LOG (under the site root).</summary>
        Public Shared Sub Publish(ByVal Ex As Exception)
            Try
                Dim StrLog As String = IO.Path.Combine(System.Web.HttpRuntime.AppDomainAppPath, System.Configuration.ConfigurationManager.AppSettings("ERROR_LOG"))
                IO.File.AppendAllText(StrLog, Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & Ex.ToString() & Environment.NewLine)
            Catch
                Throw
            End Try
        End Sub
    End Class

    Public Class TTException
        ''' <summary>The text the error page shows for an error.</summary>
        Public Shared Function GetErrMsg(ByVal IntNumber As Integer, ByVal StrDescription As String, ByVal StrLang As String, Optional ByVal Ex As Exception = Nothing) As String
            Try
                If StrDescription = "" AndAlso Ex IsNot Nothing Then StrDescription = Ex.Message
                Return "Error " & IntNumber & ": " & StrDescription
            Catch
                Throw
            End Try
        End Function
    End Class
End Namespace
