<%@ Application Language="C#" Inherits="KLTAN13.Global_asax" %>
