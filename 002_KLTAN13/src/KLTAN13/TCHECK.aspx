<%@ Page Language="C#" AutoEventWireup="false" Inherits="KLTAN13.TCHECK" %>
<!DOCTYPE html>
<html>
<head runat="server">
  <meta charset="utf-8" />
  <title>TCHECK</title>
</head>
<body>
<form id="form1" runat="server">
  <asp:Label ID="見出し" runat="server" />
  <asp:Label ID="件数" runat="server" />
  <asp:Button ID="チェック完了" runat="server" Text="チェック完了" />
  <asp:Button ID="終了" runat="server" Text="終了" />
</form>
</body>
</html>
