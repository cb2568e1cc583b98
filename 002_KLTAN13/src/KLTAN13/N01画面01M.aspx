<%@ Page Language="C#" AutoEventWireup="false" Inherits="KLTAN13.N01画面01M" %>
<!DOCTYPE html>
<html>
<head runat="server">
  <meta charset="utf-8" />
  <title>N01画面01M</title>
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
  <asp:Label ID="区分" runat="server" />
  <asp:Label ID="Label2" runat="server" />
  <asp:Label ID="Label3" runat="server" />
  <asp:Label ID="Label4" runat="server" />
  <asp:Label ID="Label5" runat="server" />
  <asp:Label ID="Label6" runat="server" />
  <asp:Label ID="Label7" runat="server" />
  <asp:TextBox ID="NN1_101" runat="server" />
  <asp:TextBox ID="NN1_102" runat="server" />
  <asp:TextBox ID="NN1_103" runat="server" />
  <asp:TextBox ID="NN1_104" runat="server" />
  <asp:TextBox ID="NN1_105" runat="server" />
  <asp:Label ID="Label16" runat="server" />
  <asp:Label ID="Label17" runat="server" />
  <asp:Label ID="Label18" runat="server" />
  <asp:Label ID="Label19" runat="server" />
  <asp:Label ID="Label20" runat="server" />
  <asp:Label ID="Label21" runat="server" />
  <asp:TextBox ID="NN1_110" runat="server" />
  <asp:TextBox ID="NN1_111" runat="server" />
  <asp:TextBox ID="NN1_112" runat="server" />
  <asp:TextBox ID="NN1_113" runat="server" />
  <asp:TextBox ID="NN1_114" runat="server" />
  <asp:TextBox ID="NN1_115" runat="server" />
  <asp:Label ID="Label31" runat="server" />
  <asp:Label ID="Label32" runat="server" />
  <asp:Label ID="Label33" runat="server" />
  <asp:Label ID="Label34" runat="server" />
  <asp:Label ID="Label35" runat="server" />
  <asp:Label ID="Label36" runat="server" />
  <asp:TextBox ID="NN1_120" runat="server" />
  <asp:TextBox ID="NN1_121" runat="server" />
  <asp:TextBox ID="NN1_122" runat="server" />
  <asp:TextBox ID="NN1_123" runat="server" />
  <asp:TextBox ID="NN1_124" runat="server" />
  <asp:TextBox ID="NN1_125" runat="server" />
  <asp:Label ID="Label44" runat="server" />
  <asp:Label ID="Label45" runat="server" />
  <asp:Label ID="Label46" runat="server" />
  <asp:Label ID="Label47" runat="server" />
  <asp:Label ID="Label48" runat="server" />
  <asp:Label ID="Label49" runat="server" />
  <asp:TextBox ID="NN1_130" runat="server" />
  <asp:TextBox ID="NN1_131" runat="server" />
  <asp:TextBox ID="NN1_132" runat="server" />
  <asp:TextBox ID="NN1_133" runat="server" />
  <asp:TextBox ID="NN1_134" runat="server" />
  <asp:TextBox ID="NN1_135" runat="server" />
  <asp:Label ID="Label56" runat="server" />
  <asp:Label ID="Label57" runat="server" />
  <asp:Label ID="Label58" runat="server" />
  <asp:Label ID="Label59" runat="server" />
  <asp:Label ID="Label60" runat="server" />
  <asp:Label ID="Label61" runat="server" />
  <asp:TextBox ID="NN1_140" runat="server" />
  <asp:TextBox ID="NN1_141" runat="server" />
  <asp:TextBox ID="NN1_142" runat="server" />
  <asp:TextBox ID="NN1_143" runat="server" />
  <asp:TextBox ID="NN1_144" runat="server" />
  <asp:TextBox ID="NN1_145" runat="server" />
  <asp:Label ID="Label68" runat="server" />
  <asp:Label ID="Label69" runat="server" />
  <asp:Label ID="Label70" runat="server" />
  <asp:Label ID="Label71" runat="server" />
  <asp:Label ID="Label72" runat="server" />
  <asp:Label ID="Label73" runat="server" />
  <asp:TextBox ID="NN1_150" runat="server" />
  <asp:TextBox ID="NN1_151" runat="server" />
  <asp:TextBox ID="NN1_152" runat="server" />
  <asp:TextBox ID="NN1_153" runat="server" />
  <asp:TextBox ID="NN1_154" runat="server" />
  <asp:TextBox ID="NN1_155" runat="server" />
  <asp:Label ID="Label80" runat="server" />
  <asp:Label ID="Label81" runat="server" />
  <asp:Label ID="Label82" runat="server" />
  <asp:Label ID="Label83" runat="server" />
  <asp:Label ID="Label84" runat="server" />
  <asp:Label ID="Label85" runat="server" />
  <asp:TextBox ID="NN1_160" runat="server" />
  <asp:TextBox ID="NN1_161" runat="server" />
  <asp:TextBox ID="NN1_162" runat="server" />
  <asp:TextBox ID="NN1_163" runat="server" />
  <asp:TextBox ID="NN1_164" runat="server" />
  <asp:TextBox ID="NN1_165" runat="server" />
  <asp:Label ID="Label92" runat="server" />
  <asp:Label ID="Label93" runat="server" />
  <asp:Label ID="Label94" runat="server" />
  <asp:Label ID="Label95" runat="server" />
  <asp:Label ID="Label96" runat="server" />
  <asp:Label ID="Label97" runat="server" />
  <asp:TextBox ID="NN1_170" runat="server" />
  <asp:TextBox ID="NN1_171" runat="server" />
  <asp:TextBox ID="NN1_172" runat="server" />
  <asp:TextBox ID="NN1_173" runat="server" />
  <asp:TextBox ID="NN1_174" runat="server" />
  <asp:TextBox ID="NN1_175" runat="server" />
  <asp:Label ID="Label104" runat="server" />
  <asp:Label ID="Label105" runat="server" />
  <asp:Label ID="Label106" runat="server" />
  <asp:Label ID="Label107" runat="server" />
  <asp:Label ID="Label108" runat="server" />
  <asp:Label ID="Label109" runat="server" />
  <asp:TextBox ID="NN1_180" runat="server" />
  <asp:TextBox ID="NN1_181" runat="server" />
  <asp:TextBox ID="NN1_182" runat="server" />
  <asp:TextBox ID="NN1_183" runat="server" />
  <asp:TextBox ID="NN1_184" runat="server" />
  <asp:TextBox ID="NN1_185" runat="server" />
  <asp:Label ID="Label116" runat="server" />
  <asp:Label ID="Label117" runat="server" />
  <asp:Label ID="Label118" runat="server" />
  <asp:Label ID="Label119" runat="server" />
  <asp:Label ID="Label120" runat="server" />
  <asp:Label ID="Label121" runat="server" />
  <asp:TextBox ID="NN1_191" runat="server" />
  <asp:TextBox ID="NN1_192" runat="server" />
  <asp:TextBox ID="NN1_193" runat="server" />
  <asp:TextBox ID="NN1_194" runat="server" />
  <asp:TextBox ID="NN1_195" runat="server" />
  <asp:Label ID="Label127" runat="server" />
  <asp:Label ID="Label128" runat="server" />
  <asp:Label ID="Label129" runat="server" />
  <asp:Label ID="Label130" runat="server" />
  <asp:Label ID="Label131" runat="server" />
  <asp:Label ID="Label132" runat="server" />
  <asp:Button ID="登録ボタン" runat="server" Text="登録ボタン" />
  <asp:Button ID="戻るボタン" runat="server" Text="戻るボタン" />
  <asp:Label ID="TCD" runat="server" />
  <asp:Label ID="TNM" runat="server" />
  <asp:Label ID="HCD" runat="server" />
  <asp:Label ID="HNM" runat="server" />
  <asp:Label ID="Label141" runat="server" />
  <asp:Label ID="Label142" runat="server" />
</form>
</body>
</html>
