<%@ Page Language="C#" AutoEventWireup="false" Inherits="KLTAN13.別V印刷年22" %>
<!DOCTYPE html>
<html>
<head runat="server">
  <meta charset="utf-8" />
  <title>別V印刷年22</title>
</head>
<body>
<form id="form1" runat="server">
  <asp:ScriptManager ID="ScriptManager1" runat="server" />
  <rsweb:ReportViewer ID="ReportViewer1" runat="server" />
  <asp:ObjectDataSource ID="ObjectDataSource1" runat="server" />
</form>
</body>
</html>
