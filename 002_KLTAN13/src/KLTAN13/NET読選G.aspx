<%@ Page Language="C#" AutoEventWireup="false" Inherits="KLTAN13.NET読選G" %>
<!DOCTYPE html>
<html>
<head runat="server">
  <meta charset="utf-8" />
  <title>NET読選G</title>
</head>
<body>
<form id="form1" runat="server">
  <asp:Label ID="TCD" runat="server" />
  <asp:Label ID="TNM" runat="server" />
  <asp:CheckBoxList ID="選択" runat="server" />
  <asp:Button ID="読込" runat="server" Text="読込" />
  <asp:Button ID="戻る" runat="server" Text="戻る" />
  <asp:Label ID="MSG1" runat="server" />
</form>
</body>
</html>
