<%@ Page Language="C#" AutoEventWireup="false" Inherits="KLTAN13.N02画面01" %>
<!DOCTYPE html>
<html>
<head runat="server">
  <meta charset="utf-8" />
  <title>N02画面01</title>
</head>
<body>
<form id="form1" runat="server">
  <asp:Button ID="ButtonDefault" runat="server" Text="ButtonDefault" />
  <asp:Label ID="Label1" runat="server" />
  <asp:Label ID="ﾈﾝﾄﾞ" runat="server" />
  <asp:Label ID="ﾈﾝｹﾞﾂ" runat="server" />
  <asp:Label ID="明細表題区分１" runat="server" />
  <asp:TextBox ID="DIV" runat="server" />
  <asp:Label ID="年月" runat="server" />
  <asp:Label ID="区分名" runat="server" />
  <asp:Label ID="Label2" runat="server" />
  <asp:Label ID="Label3" runat="server" />
  <asp:Label ID="Label4" runat="server" />
  <asp:Label ID="Label5" runat="server" />
  <asp:Label ID="Label6" runat="server" />
  <asp:Label ID="Label7" runat="server" />
  <asp:TextBox ID="NN2_101" runat="server" />
  <asp:TextBox ID="NN2_102" runat="server" />
  <asp:TextBox ID="NN2_103" runat="server" />
  <asp:TextBox ID="NN2_104" runat="server" />
  <asp:TextBox ID="NN2_105" runat="server" />
  <asp:Label ID="Label16" runat="server" />
  <asp:Label ID="Label17" runat="server" />
  <asp:Label ID="Label18" runat="server" />
  <asp:Label ID="Label19" runat="server" />
  <asp:Label ID="Label20" runat="server" />
  <asp:Label ID="Label21" runat="server" />
  <asp:TextBox ID="NN2_110" runat="server" />
  <asp:TextBox ID="NN2_111" runat="server" />
  <asp:TextBox ID="NN2_112" runat="server" />
  <asp:TextBox ID="NN2_113" runat="server" />
  <asp:TextBox ID="NN2_114" runat="server" />
  <asp:TextBox ID="NN2_115" runat="server" />
  <asp:Label ID="Label31" runat="server" />
  <asp:Label ID="Label32" runat="server" />
  <asp:Label ID="Label33" runat="server" />
  <asp:Label ID="Label34" runat="server" />
  <asp:Label ID="Label35" runat="server" />
  <asp:Label ID="Label36" runat="server" />
  <asp:TextBox ID="NN2_120" runat="server" />
  <asp:TextBox ID="NN2_121" runat="server" />
  <asp:TextBox ID="NN2_122" runat="server" />
  <asp:TextBox ID="NN2_123" runat="server" />
  <asp:TextBox ID="NN2_124" runat="server" />
  <asp:TextBox ID="NN2_125" runat="server" />
  <asp:Label ID="Label43" runat="server" />
  <asp:Label ID="Label44" runat="server" />
  <asp:Label ID="Label45" runat="server" />
  <asp:Label ID="Label46" runat="server" />
  <asp:Label ID="Label47" runat="server" />
  <asp:Label ID="Label48" runat="server" />
  <asp:TextBox ID="NN2_130" runat="server" />
  <asp:TextBox ID="NN2_131" runat="server" />
  <asp:TextBox ID="NN2_132" runat="server" />
  <asp:TextBox ID="NN2_133" runat="server" />
  <asp:TextBox ID="NN2_134" runat="server" />
  <asp:TextBox ID="NN2_135" runat="server" />
  <asp:Label ID="Label55" runat="server" />
  <asp:Label ID="Label56" runat="server" />
  <asp:Label ID="Label57" runat="server" />
  <asp:Label ID="Label58" runat="server" />
  <asp:Label ID="Label59" runat="server" />
  <asp:Label ID="Label60" runat="server" />
  <asp:TextBox ID="NN2_140" runat="server" />
  <asp:TextBox ID="NN2_141" runat="server" />
  <asp:TextBox ID="NN2_142" runat="server" />
  <asp:TextBox ID="NN2_143" runat="server" />
  <asp:TextBox ID="NN2_144" runat="server" />
  <asp:TextBox ID="NN2_145" runat="server" />
  <asp:Label ID="Label67" runat="server" />
  <asp:Label ID="Label68" runat="server" />
  <asp:Label ID="Label69" runat="server" />
  <asp:Label ID="Label70" runat="server" />
  <asp:Label ID="Label71" runat="server" />
  <asp:Label ID="Label72" runat="server" />
  <asp:TextBox ID="NN2_150" runat="server" />
  <asp:TextBox ID="NN2_151" runat="server" />
  <asp:TextBox ID="NN2_152" runat="server" />
  <asp:TextBox ID="NN2_153" runat="server" />
  <asp:TextBox ID="NN2_154" runat="server" />
  <asp:TextBox ID="NN2_155" runat="server" />
  <asp:Label ID="Label79" runat="server" />
  <asp:Label ID="Label80" runat="server" />
  <asp:Label ID="Label81" runat="server" />
  <asp:Label ID="Label82" runat="server" />
  <asp:Label ID="Label83" runat="server" />
  <asp:Label ID="Label84" runat="server" />
  <asp:TextBox ID="NN2_160" runat="server" />
  <asp:TextBox ID="NN2_161" runat="server" />
  <asp:TextBox ID="NN2_162" runat="server" />
  <asp:TextBox ID="NN2_163" runat="server" />
  <asp:TextBox ID="NN2_164" runat="server" />
  <asp:TextBox ID="NN2_165" runat="server" />
  <asp:Label ID="Label91" runat="server" />
  <asp:Label ID="Label92" runat="server" />
  <asp:Label ID="Label93" runat="server" />
  <asp:Label ID="Label94" runat="server" />
  <asp:Label ID="Label95" runat="server" />
  <asp:Label ID="Label96" runat="server" />
  <asp:TextBox ID="NN2_170" runat="server" />
  <asp:TextBox ID="NN2_171" runat="server" />
  <asp:TextBox ID="NN2_172" runat="server" />
  <asp:TextBox ID="NN2_173" runat="server" />
  <asp:TextBox ID="NN2_174" runat="server" />
  <asp:TextBox ID="NN2_175" runat="server" />
  <asp:Label ID="Label103" runat="server" />
  <asp:Label ID="Label104" runat="server" />
  <asp:Label ID="Label105" runat="server" />
  <asp:Label ID="Label106" runat="server" />
  <asp:Label ID="Label107" runat="server" />
  <asp:Label ID="Label108" runat="server" />
  <asp:TextBox ID="NN2_180" runat="server" />
  <asp:TextBox ID="NN2_181" runat="server" />
  <asp:TextBox ID="NN2_182" runat="server" />
  <asp:TextBox ID="NN2_183" runat="server" />
  <asp:TextBox ID="NN2_184" runat="server" />
  <asp:TextBox ID="NN2_185" runat="server" />
  <asp:Label ID="Label115" runat="server" />
  <asp:Label ID="Label116" runat="server" />
  <asp:Label ID="Label117" runat="server" />
  <asp:Label ID="Label118" runat="server" />
  <asp:Label ID="Label119" runat="server" />
  <asp:Label ID="Label120" runat="server" />
  <asp:TextBox ID="NN2_191" runat="server" />
  <asp:TextBox ID="NN2_192" runat="server" />
  <asp:TextBox ID="NN2_193" runat="server" />
  <asp:TextBox ID="NN2_194" runat="server" />
  <asp:TextBox ID="NN2_195" runat="server" />
  <asp:Label ID="Label126" runat="server" />
  <asp:Label ID="Label127" runat="server" />
  <asp:Label ID="Label128" runat="server" />
  <asp:Label ID="Label129" runat="server" />
  <asp:Label ID="Label130" runat="server" />
  <asp:Label ID="Label131" runat="server" />
  <asp:Button ID="登録ボタン" runat="server" Text="登録ボタン" />
  <asp:Button ID="戻るボタン" runat="server" Text="戻るボタン" />
  <asp:Label ID="TCD" runat="server" />
  <asp:Label ID="TNM" runat="server" />
  <asp:Label ID="HCD" runat="server" />
  <asp:Label ID="HNM" runat="server" />
  <asp:Label ID="Label140" runat="server" />
  <asp:Label ID="Label141" runat="server" />
</form>
</body>
</html>
