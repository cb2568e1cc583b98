<%@ Page Language="C#" AutoEventWireup="false" Inherits="KLTAN13.入老画面3" %>
<!DOCTYPE html>
<html>
<head runat="server">
  <meta charset="utf-8" />
  <title>入老画面3</title>
</head>
<body>
<form id="form1" runat="server">
  <asp:Button ID="ButtonDefault" runat="server" Text="ButtonDefault" />
  <asp:Label ID="Label1" runat="server" />
  <asp:Label ID="年月" runat="server" />
  <asp:Label ID="ﾈﾝﾄﾞ" runat="server" />
  <asp:Label ID="ﾈﾝｹﾞﾂ" runat="server" />
  <asp:Label ID="Label5" runat="server" />
  <asp:Label ID="Label6" runat="server" />
  <asp:Label ID="Label7" runat="server" />
  <asp:Label ID="Label8" runat="server" />
  <asp:Label ID="Label9" runat="server" />
  <asp:Label ID="Label10" runat="server" />
  <asp:Label ID="Label11" runat="server" />
  <asp:Label ID="Label12" runat="server" />
  <asp:Label ID="Label13" runat="server" />
  <asp:Label ID="Label14" runat="server" />
  <asp:Label ID="Label15" runat="server" />
  <asp:TextBox ID="W1" runat="server" />
  <asp:TextBox ID="W51" runat="server" />
  <asp:TextBox ID="W4" runat="server" />
  <asp:TextBox ID="W5" runat="server" />
  <asp:TextBox ID="W52" runat="server" />
  <asp:TextBox ID="W6" runat="server" />
  <asp:TextBox ID="W97" runat="server" />
  <asp:Label ID="Label23" runat="server" />
  <asp:Label ID="Label24" runat="server" />
  <asp:Label ID="Label25" runat="server" />
  <asp:Label ID="Label26" runat="server" />
  <asp:Label ID="Label27" runat="server" />
  <asp:Label ID="Label28" runat="server" />
  <asp:Label ID="Label29" runat="server" />
  <asp:Label ID="Label30" runat="server" />
  <asp:Label ID="Label31" runat="server" />
  <asp:Label ID="Label32" runat="server" />
  <asp:Label ID="Label33" runat="server" />
  <asp:TextBox ID="W7" runat="server" />
  <asp:TextBox ID="W8" runat="server" />
  <asp:TextBox ID="W53" runat="server" />
  <asp:Label ID="Label37" runat="server" />
  <asp:Label ID="Label38" runat="server" />
  <asp:Label ID="Label39" runat="server" />
  <asp:Label ID="Label40" runat="server" />
  <asp:Label ID="Label41" runat="server" />
  <asp:Label ID="Label42" runat="server" />
  <asp:Label ID="Label43" runat="server" />
  <asp:Label ID="Label44" runat="server" />
  <asp:Label ID="Label45" runat="server" />
  <asp:Label ID="Label46" runat="server" />
  <asp:Label ID="Label47" runat="server" />
  <asp:Label ID="Label48" runat="server" />
  <asp:TextBox ID="W54" runat="server" />
  <asp:TextBox ID="W55" runat="server" />
  <asp:TextBox ID="W56" runat="server" />
  <asp:TextBox ID="W57" runat="server" />
  <asp:TextBox ID="W59" runat="server" />
  <asp:Label ID="Label54" runat="server" />
  <asp:Label ID="Label55" runat="server" />
  <asp:Label ID="Label56" runat="server" />
  <asp:Label ID="Label57" runat="server" />
  <asp:Label ID="Label58" runat="server" />
  <asp:Label ID="Label59" runat="server" />
  <asp:Label ID="Label60" runat="server" />
  <asp:Label ID="Label61" runat="server" />
  <asp:TextBox ID="W60" runat="server" />
  <asp:TextBox ID="W61" runat="server" />
  <asp:TextBox ID="W62" runat="server" />
  <asp:TextBox ID="W63" runat="server" />
  <asp:TextBox ID="W65" runat="server" />
  <asp:Label ID="Label67" runat="server" />
  <asp:Label ID="Label70" runat="server" />
  <asp:Label ID="Label71" runat="server" />
  <asp:Label ID="Label72" runat="server" />
  <asp:Label ID="Label73" runat="server" />
  <asp:Label ID="Label74" runat="server" />
  <asp:Label ID="Label75" runat="server" />
  <asp:TextBox ID="W25" runat="server" />
  <asp:TextBox ID="W26" runat="server" />
  <asp:TextBox ID="W27" runat="server" />
  <asp:TextBox ID="W28" runat="server" />
  <asp:TextBox ID="W30" runat="server" />
  <asp:Label ID="Label81" runat="server" />
  <asp:Label ID="Label82" runat="server" />
  <asp:Label ID="Label83" runat="server" />
  <asp:Label ID="Label84" runat="server" />
  <asp:Label ID="Label85" runat="server" />
  <asp:Label ID="Label86" runat="server" />
  <asp:Label ID="Label87" runat="server" />
  <asp:Label ID="Label88" runat="server" />
  <asp:TextBox ID="W32" runat="server" />
  <asp:TextBox ID="W33" runat="server" />
  <asp:TextBox ID="W34" runat="server" />
  <asp:TextBox ID="W35" runat="server" />
  <asp:TextBox ID="W37" runat="server" />
  <asp:Label ID="Label94" runat="server" />
  <asp:Label ID="Label95" runat="server" />
  <asp:Label ID="Label96" runat="server" />
  <asp:Label ID="Label97" runat="server" />
  <asp:Label ID="Label98" runat="server" />
  <asp:Label ID="Label99" runat="server" />
  <asp:TextBox ID="W901" runat="server" />
  <asp:Label ID="Label101" runat="server" />
  <asp:TextBox ID="W902" runat="server" />
  <asp:TextBox ID="W903" runat="server" />
  <asp:Label ID="Label104" runat="server" />
  <asp:Label ID="Label105" runat="server" />
  <asp:Button ID="登録ボタン" runat="server" Text="登録ボタン" />
  <asp:Button ID="戻るボタン" runat="server" Text="戻るボタン" />
  <asp:Label ID="TCD" runat="server" />
  <asp:Label ID="TNM" runat="server" />
  <asp:Label ID="HCD" runat="server" />
  <asp:Label ID="HNM" runat="server" />
  <asp:Label ID="Label112" runat="server" />
  <asp:Label ID="Label113" runat="server" />
</form>
</body>
</html>
