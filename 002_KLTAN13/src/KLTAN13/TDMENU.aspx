<%@ Page Language="C#" AutoEventWireup="false" Inherits="KLTAN13.TDMENU" %>
<!DOCTYPE html>
<html>
<head runat="server">
  <meta charset="utf-8" />
  <title>TDMENU</title>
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
  <asp:TextBox ID="大区分" runat="server" />
  <asp:TextBox ID="中区分" runat="server" />
  <asp:TextBox ID="年月1" runat="server" />
  <asp:TextBox ID="区分" runat="server" />
  <asp:Button ID="事N作成" runat="server" Text="事N作成" />
  <asp:Button ID="事N作成減免" runat="server" Text="事N作成減免" />
  <asp:Button ID="事N作成訪" runat="server" Text="事N作成訪" />
  <asp:Button ID="事V14作成" runat="server" Text="事V14作成" />
  <asp:Button ID="事V15作成" runat="server" Text="事V15作成" />
  <asp:Button ID="事N301更新" runat="server" Text="事N301更新" />
  <asp:Button ID="事N302更新" runat="server" Text="事N302更新" />
  <asp:Button ID="事N303更新" runat="server" Text="事N303更新" />
  <asp:Button ID="事N304更新" runat="server" Text="事N304更新" />
  <asp:Button ID="事N305更新" runat="server" Text="事N305更新" />
  <asp:Button ID="事N306更新" runat="server" Text="事N306更新" />
  <asp:Button ID="事N307更新" runat="server" Text="事N307更新" />
  <asp:Button ID="事N308更新" runat="server" Text="事N308更新" />
  <asp:Button ID="事N309更新" runat="server" Text="事N309更新" />
  <asp:Button ID="事N310更新" runat="server" Text="事N310更新" />
  <asp:Button ID="事N311更新" runat="server" Text="事N311更新" />
  <asp:Button ID="事N313更新" runat="server" Text="事N313更新" />
  <asp:Button ID="事N315更新" runat="server" Text="事N315更新" />
  <asp:Button ID="事N316更新" runat="server" Text="事N316更新" />
  <asp:Button ID="事N318更新" runat="server" Text="事N318更新" />
  <asp:Button ID="事N319更新" runat="server" Text="事N319更新" />
  <asp:Button ID="事V401更新" runat="server" Text="事V401更新" />
  <asp:Button ID="事V402更新" runat="server" Text="事V402更新" />
  <asp:Button ID="事V403更新" runat="server" Text="事V403更新" />
  <asp:Button ID="事V404更新" runat="server" Text="事V404更新" />
  <asp:Button ID="事V405更新" runat="server" Text="事V405更新" />
  <asp:Button ID="事V406更新" runat="server" Text="事V406更新" />
  <asp:Button ID="事V407更新" runat="server" Text="事V407更新" />
  <asp:Button ID="事V408更新" runat="server" Text="事V408更新" />
  <asp:Button ID="事V409更新" runat="server" Text="事V409更新" />
  <asp:Button ID="事V410更新" runat="server" Text="事V410更新" />
  <asp:Button ID="事V411更新" runat="server" Text="事V411更新" />
  <asp:Button ID="事V412更新" runat="server" Text="事V412更新" />
  <asp:Button ID="事V413更新" runat="server" Text="事V413更新" />
  <asp:Button ID="事V414更新" runat="server" Text="事V414更新" />
  <asp:Button ID="事V416更新" runat="server" Text="事V416更新" />
  <asp:Button ID="事V417更新" runat="server" Text="事V417更新" />
  <asp:Button ID="事V印刷4" runat="server" Text="事V印刷4" />
  <asp:Button ID="事N印刷01" runat="server" Text="事N印刷01" />
  <asp:Button ID="事N印刷減免" runat="server" Text="事N印刷減免" />
  <asp:Button ID="V一覧削除" runat="server" Text="V一覧削除" OnClientClick="return confirm('V一覧表の行をすべて削除します。よろしいですか？')" />
  <asp:Button ID="N一覧削除" runat="server" Text="N一覧削除" OnClientClick="return confirm('N一覧表の行をすべて削除します。よろしいですか？')" />
  <asp:Button ID="X1一覧削除" runat="server" Text="X1一覧削除" OnClientClick="return confirm('X1一覧表の行をすべて削除します。よろしいですか？')" />
  <asp:Button ID="X3一覧削除" runat="server" Text="X3一覧削除" OnClientClick="return confirm('X3一覧表の行をすべて削除します。よろしいですか？')" />
  <asp:Button ID="戻る" runat="server" Text="戻る" />
  <asp:Label ID="MSG1" runat="server" />
</form>
</body>
</html>
