<%@ Page Language="C#" AutoEventWireup="false" Inherits="KLTAN13.TMENU" %>
<!DOCTYPE html>
<html>
<head runat="server">
  <meta charset="utf-8" />
  <title>TMENU</title>
</head>
<body>
<form id="form1" runat="server">
  <asp:ScriptManager ID="ScriptManager1" runat="server" />
  <asp:Button ID="ButtonDefault" runat="server" Text="ButtonDefault" />
  <asp:Label ID="Label1" runat="server" />
  <asp:Label ID="NENDO" runat="server" />
  <asp:Label ID="TUKI" runat="server" />
  <asp:Label ID="TCD" runat="server" />
  <asp:Label ID="TNM" runat="server" />
  <asp:Label ID="HCD" runat="server" />
  <asp:Label ID="HNM" runat="server" />
  <asp:Label ID="Label5" runat="server" />
  <asp:Label ID="Label2" runat="server" />
  <asp:Label ID="Label6" runat="server" />
  <asp:Label ID="Label11" runat="server" />
  <asp:Button ID="基礎" runat="server" Text="基礎" />
  <asp:Button ID="月報" runat="server" Text="月報" />
  <asp:Button ID="集計" runat="server" Text="集計" />
  <asp:Button ID="更新" runat="server" Text="更新" />
  <asp:Button ID="年報" runat="server" Text="年報" />
  <asp:Button ID="補助" runat="server" Text="補助" />
  <asp:Button ID="終了" runat="server" Text="終了" />
  <asp:Label ID="MSG1" runat="server" />
  <asp:Label ID="MSG11" runat="server" />
  <asp:Label ID="MSG2" runat="server" />
  <asp:Label ID="MSG3" runat="server" />
  <asp:Label ID="MSG4" runat="server" />
  <asp:Label ID="MSG5" runat="server" />
  <asp:Label ID="MSG6" runat="server" />
  <asp:Label ID="MSG7" runat="server" />
  <asp:Label ID="MSG8" runat="server" />
</form>
</body>
</html>
