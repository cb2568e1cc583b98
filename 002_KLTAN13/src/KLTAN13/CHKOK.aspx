<%@ Page Language="C#" AutoEventWireup="false" Inherits="KLTAN13.CHKOK" %>
<!DOCTYPE html>
<html>
<head runat="server">
  <meta charset="utf-8" />
  <title>CHKOK</title>
</head>
<body>
<form id="form1" runat="server">
  <asp:Button ID="ButtonDefault" runat="server" Text="ButtonDefault" />
  <asp:Label ID="Label1" runat="server" />
  <asp:Label ID="Label2" runat="server" />
  <asp:CheckBox ID="チェック完了" runat="server" Text="チェック完了" />
  <asp:Button ID="終了" runat="server" Text="終了" />
</form>
</body>
</html>
