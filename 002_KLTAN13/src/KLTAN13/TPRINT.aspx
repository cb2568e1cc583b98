<%@ Page Language="C#" AutoEventWireup="false" Inherits="KLTAN13.TPRINT" %>
<!DOCTYPE html>
<html>
<head runat="server">
  <meta charset="utf-8" />
  <title>TPRINT</title>
</head>
<body>
<form id="form1" runat="server">
  <asp:Label ID="MSG" runat="server" />
</form>
</body>
</html>
