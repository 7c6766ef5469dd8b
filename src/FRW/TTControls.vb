Namespace Global.TTtext.FRW
    ''' <summary>The framework's text box; the pages use it as a TextBox.</summary>
    Public Class TTtext
        Inherits System.Web.UI.WebControls.TextBox
    End Class
End Namespace

Namespace Global.TTDateWeb.TTControl
    ''' <summary>The framework's date box; the pages use it as a TextBox holding a date in Global_asax.DateFormat.</summary>
    Public Class TTDateWeb
        Inherits System.Web.UI.WebControls.TextBox
    End Class
End Namespace
