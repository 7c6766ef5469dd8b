<%@ Application Language="C#" Inherits="WELNONO.Global_asax" %>
