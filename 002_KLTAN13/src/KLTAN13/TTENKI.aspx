<%@ Page Language="C#" AutoEventWireup="false" Inherits="KLTAN13.TTENKI" %>
<!DOCTYPE html>
<html>
<head runat="server">
  <meta charset="utf-8" />
  <title>TTENKI</title>
</head>
<body>
<form id="form1" runat="server">
  <asp:Label ID="MSG" runat="server" />
  <asp:Button ID="戻る" runat="server" Text="戻る" />
</form>
</body>
</html>
