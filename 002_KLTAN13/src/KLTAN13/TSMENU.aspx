<%@ Page Language="C#" AutoEventWireup="false" Inherits="KLTAN13.TSMENU" %>
<!DOCTYPE html>
<html>
<head runat="server">
  <meta charset="utf-8" />
  <title>TSMENU</title>
</head>
<body>
<form id="form1" runat="server">
  <asp:ScriptManager ID="ScriptManager1" runat="server" />
  <asp:Label ID="NENDO" runat="server" />
  <asp:Label ID="TUKI" runat="server" />
  <asp:Label ID="TCD" runat="server" />
  <asp:Label ID="TNM" runat="server" />
  <asp:Label ID="HCD" runat="server" />
  <asp:Label ID="HNM" runat="server" />
  <asp:TextBox ID="年月1" runat="server" />
  <asp:TextBox ID="年月2" runat="server" />
  <asp:TextBox ID="区分" runat="server" />
  <asp:Button ID="集V前" runat="server" Text="集V前" />
  <asp:Button ID="集V集計50" runat="server" Text="集V集計50" />
  <asp:Button ID="集V集計51" runat="server" Text="集V集計51" />
  <asp:Button ID="集V集計52" runat="server" Text="集V集計52" />
  <asp:Button ID="集V集計61" runat="server" Text="集V集計61" />
  <asp:Button ID="集V集計62" runat="server" Text="集V集計62" />
  <asp:Button ID="集V集計70" runat="server" Text="集V集計70" />
  <asp:Button ID="集V集計72" runat="server" Text="集V集計72" />
  <asp:Button ID="集N集計4" runat="server" Text="集N集計4" />
  <asp:Button ID="集N集計5" runat="server" Text="集N集計5" />
  <asp:Button ID="集N集計14" runat="server" Text="集N集計14" />
  <asp:Button ID="集N集計15" runat="server" Text="集N集計15" />
  <asp:Button ID="集N集計31" runat="server" Text="集N集計31" />
  <asp:Button ID="集N集計32" runat="server" Text="集N集計32" />
  <asp:Button ID="集U前" runat="server" Text="集U前" />
  <asp:Button ID="集U前01" runat="server" Text="集U前01" />
  <asp:Button ID="集U集計" runat="server" Text="集U集計" />
  <asp:Button ID="集U集計01" runat="server" Text="集U集計01" />
  <asp:Button ID="集U集計02" runat="server" Text="集U集計02" />
  <asp:Button ID="集V印刷11" runat="server" Text="集V印刷11" />
  <asp:Button ID="集V印刷12" runat="server" Text="集V印刷12" />
  <asp:Button ID="集V印刷21" runat="server" Text="集V印刷21" />
  <asp:Button ID="集V印刷22" runat="server" Text="集V印刷22" />
  <asp:Button ID="集V印刷31" runat="server" Text="集V印刷31" />
  <asp:Button ID="集V印刷32" runat="server" Text="集V印刷32" />
  <asp:Button ID="集N印刷11" runat="server" Text="集N印刷11" />
  <asp:Button ID="集N印刷12" runat="server" Text="集N印刷12" />
  <asp:Button ID="集N印刷21" runat="server" Text="集N印刷21" />
  <asp:Button ID="集N印刷22" runat="server" Text="集N印刷22" />
  <asp:Button ID="集N印刷31" runat="server" Text="集N印刷31" />
  <asp:Button ID="集N印刷32" runat="server" Text="集N印刷32" />
  <asp:Button ID="集U印刷" runat="server" Text="集U印刷" />
  <asp:Button ID="集U印刷01" runat="server" Text="集U印刷01" />
  <asp:Button ID="集U印刷02" runat="server" Text="集U印刷02" />
  <asp:Button ID="集V削除" runat="server" Text="集V削除" OnClientClick="return confirm('別表集Vの行をすべて削除します。よろしいですか？')" />
  <asp:Button ID="集N削除" runat="server" Text="集N削除" OnClientClick="return confirm('別表集Nの行をすべて削除します。よろしいですか？')" />
  <asp:Button ID="集U削除" runat="server" Text="集U削除" OnClientClick="return confirm('別表集Uの行をすべて削除します。よろしいですか？')" />
  <asp:Button ID="戻る" runat="server" Text="戻る" />
  <asp:Label ID="MSG1" runat="server" />
</form>
</body>
</html>
