<%@ Page Language="C#" AutoEventWireup="false" Inherits="WELNONO.UI_Logout" %>
