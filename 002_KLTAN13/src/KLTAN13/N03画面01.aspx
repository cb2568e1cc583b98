<%@ Page Language="C#" AutoEventWireup="false" Inherits="KLTAN13.N03画面01" %>
<!DOCTYPE html>
<html>
<head runat="server">
  <meta charset="utf-8" />
  <title>N03画面01</title>
</head>
<body>
<form id="form1" runat="server">
  <asp:Button ID="ButtonDefault" runat="server" Text="ButtonDefault" />
  <asp:Label ID="Label1" runat="server" />
  <asp:Label ID="ﾈﾝﾄﾞ" runat="server" />
  <asp:Label ID="ﾈﾝｹﾞﾂ" runat="server" />
  <asp:Label ID="明細表題区分" runat="server" />
  <asp:TextBox ID="DIV" runat="server" />
  <asp:Label ID="年月" runat="server" />
  <asp:Label ID="明細表題区分１" runat="server" />
  <asp:Label ID="区分名" runat="server" />
  <asp:Label ID="明細表題区分２" runat="server" />
  <asp:Label ID="Label2" runat="server" />
  <asp:Label ID="Label3" runat="server" />
  <asp:Label ID="Label4" runat="server" />
  <asp:Label ID="Label5" runat="server" />
  <asp:Label ID="Label6" runat="server" />
  <asp:Label ID="Label7" runat="server" />
  <asp:Label ID="Label11" runat="server" />
  <asp:TextBox ID="NN3_101" runat="server" />
  <asp:TextBox ID="NN3_102" runat="server" />
  <asp:TextBox ID="NN3_103" runat="server" />
  <asp:TextBox ID="NN3_104" runat="server" />
  <asp:TextBox ID="NN3_105" runat="server" />
  <asp:Label ID="Label17" runat="server" />
  <asp:Label ID="Label18" runat="server" />
  <asp:Label ID="Label19" runat="server" />
  <asp:Label ID="Label20" runat="server" />
  <asp:Label ID="Label21" runat="server" />
  <asp:TextBox ID="NN3_110" runat="server" />
  <asp:TextBox ID="NN3_111" runat="server" />
  <asp:TextBox ID="NN3_112" runat="server" />
  <asp:TextBox ID="NN3_113" runat="server" />
  <asp:TextBox ID="NN3_114" runat="server" />
  <asp:TextBox ID="NN3_115" runat="server" />
  <asp:Label ID="Label33" runat="server" />
  <asp:Label ID="Label34" runat="server" />
  <asp:Label ID="Label35" runat="server" />
  <asp:Label ID="Label36" runat="server" />
  <asp:Label ID="Label37" runat="server" />
  <asp:Label ID="Label38" runat="server" />
  <asp:TextBox ID="NN3_120" runat="server" />
  <asp:TextBox ID="NN3_121" runat="server" />
  <asp:TextBox ID="NN3_122" runat="server" />
  <asp:TextBox ID="NN3_123" runat="server" />
  <asp:TextBox ID="NN3_124" runat="server" />
  <asp:TextBox ID="NN3_125" runat="server" />
  <asp:Label ID="Label45" runat="server" />
  <asp:Label ID="Label46" runat="server" />
  <asp:Label ID="Label47" runat="server" />
  <asp:Label ID="Label48" runat="server" />
  <asp:Label ID="Label49" runat="server" />
  <asp:Label ID="Label50" runat="server" />
  <asp:TextBox ID="NN3_130" runat="server" />
  <asp:TextBox ID="NN3_131" runat="server" />
  <asp:TextBox ID="NN3_132" runat="server" />
  <asp:TextBox ID="NN3_133" runat="server" />
  <asp:TextBox ID="NN3_134" runat="server" />
  <asp:TextBox ID="NN3_135" runat="server" />
  <asp:Label ID="Label57" runat="server" />
  <asp:Label ID="Label58" runat="server" />
  <asp:Label ID="Label59" runat="server" />
  <asp:Label ID="Label60" runat="server" />
  <asp:Label ID="Label61" runat="server" />
  <asp:Label ID="Label62" runat="server" />
  <asp:TextBox ID="NN3_140" runat="server" />
  <asp:TextBox ID="NN3_141" runat="server" />
  <asp:TextBox ID="NN3_142" runat="server" />
  <asp:TextBox ID="NN3_143" runat="server" />
  <asp:TextBox ID="NN3_144" runat="server" />
  <asp:TextBox ID="NN3_145" runat="server" />
  <asp:Label ID="Label69" runat="server" />
  <asp:Label ID="Label70" runat="server" />
  <asp:Label ID="Label71" runat="server" />
  <asp:Label ID="Label72" runat="server" />
  <asp:Label ID="Label73" runat="server" />
  <asp:Label ID="Label74" runat="server" />
  <asp:TextBox ID="NN3_150" runat="server" />
  <asp:TextBox ID="NN3_151" runat="server" />
  <asp:TextBox ID="NN3_152" runat="server" />
  <asp:TextBox ID="NN3_153" runat="server" />
  <asp:TextBox ID="NN3_154" runat="server" />
  <asp:TextBox ID="NN3_155" runat="server" />
  <asp:Label ID="Label81" runat="server" />
  <asp:Label ID="Label82" runat="server" />
  <asp:Label ID="Label83" runat="server" />
  <asp:Label ID="Label84" runat="server" />
  <asp:Label ID="Label85" runat="server" />
  <asp:Label ID="Label86" runat="server" />
  <asp:TextBox ID="NN3_160" runat="server" />
  <asp:TextBox ID="NN3_161" runat="server" />
  <asp:TextBox ID="NN3_162" runat="server" />
  <asp:TextBox ID="NN3_163" runat="server" />
  <asp:TextBox ID="NN3_164" runat="server" />
  <asp:TextBox ID="NN3_165" runat="server" />
  <asp:Label ID="Label93" runat="server" />
  <asp:Label ID="Label94" runat="server" />
  <asp:Label ID="Label95" runat="server" />
  <asp:Label ID="Label96" runat="server" />
  <asp:Label ID="Label97" runat="server" />
  <asp:Label ID="Label98" runat="server" />
  <asp:TextBox ID="NN3_170" runat="server" />
  <asp:TextBox ID="NN3_171" runat="server" />
  <asp:TextBox ID="NN3_172" runat="server" />
  <asp:TextBox ID="NN3_173" runat="server" />
  <asp:TextBox ID="NN3_174" runat="server" />
  <asp:TextBox ID="NN3_175" runat="server" />
  <asp:Label ID="Label105" runat="server" />
  <asp:Label ID="Label106" runat="server" />
  <asp:Label ID="Label107" runat="server" />
  <asp:Label ID="Label108" runat="server" />
  <asp:Label ID="Label109" runat="server" />
  <asp:Label ID="Label110" runat="server" />
  <asp:TextBox ID="NN3_180" runat="server" />
  <asp:TextBox ID="NN3_181" runat="server" />
  <asp:TextBox ID="NN3_182" runat="server" />
  <asp:TextBox ID="NN3_183" runat="server" />
  <asp:TextBox ID="NN3_184" runat="server" />
  <asp:TextBox ID="NN3_185" runat="server" />
  <asp:Label ID="Label117" runat="server" />
  <asp:Label ID="Label118" runat="server" />
  <asp:Label ID="Label119" runat="server" />
  <asp:Label ID="Label120" runat="server" />
  <asp:Label ID="Label121" runat="server" />
  <asp:Label ID="Label122" runat="server" />
  <asp:TextBox ID="NN3_191" runat="server" />
  <asp:TextBox ID="NN3_192" runat="server" />
  <asp:TextBox ID="NN3_193" runat="server" />
  <asp:TextBox ID="NN3_194" runat="server" />
  <asp:TextBox ID="NN3_195" runat="server" />
  <asp:Label ID="Label128" runat="server" />
  <asp:Label ID="Label129" runat="server" />
  <asp:Label ID="Label130" runat="server" />
  <asp:Label ID="Label131" runat="server" />
  <asp:Label ID="Label132" runat="server" />
  <asp:Label ID="Label133" runat="server" />
  <asp:Button ID="登録ボタン" runat="server" Text="登録ボタン" />
  <asp:Button ID="戻るボタン" runat="server" Text="戻るボタン" />
  <asp:Label ID="TCD" runat="server" />
  <asp:Label ID="TNM" runat="server" />
  <asp:Label ID="HCD" runat="server" />
  <asp:Label ID="HNM" runat="server" />
  <asp:Label ID="Label142" runat="server" />
  <asp:Label ID="Label143" runat="server" />
</form>
</body>
</html>
