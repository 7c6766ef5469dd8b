''' <summary>UI helpers shared by the screens.</summary>
Public Class clsUIFunctions

    ''' <summary>The separator of a purpose: for "GetIt", between the acronym, the mode and the key values.</summary>
    Public Function FnGetDelimiter(ByVal StrPurpose As String) As String
        Try
            Select Case StrPurpose
                Case "GetIt"
                    Return ";"
                Case Else
                    Return "|"
            End Select
        Catch
            Throw
        End Try
    End Function

    Public Function FnGetItCommon(ByVal StrGetIt As String, ByVal StrCurScrId As String, ByVal StrUsrId As String, ByVal StrJobRole As String) As Collection
        Throw New NotImplementedException("GetIt: issue 5")
    End Function

End Class
