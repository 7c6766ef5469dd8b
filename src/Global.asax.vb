Public Class Global_asax
    Inherits System.Web.HttpApplication

    ''' <summary>The one date format of the pages and the object managers.</summary>
    Public Const DateFormat As String = "dd/MM/yyyy"

End Class
