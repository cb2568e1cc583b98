<%@ Page Language="C#" AutoEventWireup="false" Inherits="KLTAN13.ERR様" %>
<!DOCTYPE html>
<html>
<head runat="server">
  <meta charset="utf-8" />
  <title>ERR様</title>
</head>
<body>
<form id="form1" runat="server">
  <asp:ScriptManager ID="ScriptManager1" runat="server" />
  <asp:Button ID="ButtonDefault" runat="server" Text="ButtonDefault" />
  <asp:Label ID="見出し" runat="server" />
  <asp:Label ID="Label4" runat="server" />
  <asp:Label ID="Label5" runat="server" />
  <asp:Label ID="Label6" runat="server" />
  <asp:Label ID="Label7" runat="server" />
  <asp:Label ID="Label8" runat="server" />
  <asp:Label ID="Label9" runat="server" />
  <asp:Button ID="詳細01" runat="server" Text="詳細01" />
  <asp:Button ID="詳細02" runat="server" Text="詳細02" />
  <asp:Button ID="詳細03" runat="server" Text="詳細03" />
  <asp:Button ID="詳細04" runat="server" Text="詳細04" />
  <asp:Button ID="詳細05" runat="server" Text="詳細05" />
  <asp:Button ID="詳細06" runat="server" Text="詳細06" />
  <asp:Button ID="詳細07" runat="server" Text="詳細07" />
  <asp:Button ID="詳細08" runat="server" Text="詳細08" />
  <asp:Button ID="詳細09" runat="server" Text="詳細09" />
  <asp:Button ID="詳細10" runat="server" Text="詳細10" />
  <asp:Button ID="詳細11" runat="server" Text="詳細11" />
  <asp:Button ID="詳細12" runat="server" Text="詳細12" />
  <asp:Button ID="詳細13" runat="server" Text="詳細13" />
  <asp:Button ID="詳細14" runat="server" Text="詳細14" />
  <asp:Button ID="詳細15" runat="server" Text="詳細15" />
  <asp:Button ID="詳細16" runat="server" Text="詳細16" />
  <asp:Button ID="詳細17" runat="server" Text="詳細17" />
  <asp:Button ID="詳細18" runat="server" Text="詳細18" />
  <asp:Button ID="詳細19" runat="server" Text="詳細19" />
  <asp:Button ID="詳細20" runat="server" Text="詳細20" />
  <asp:Button ID="詳細21" runat="server" Text="詳細21" />
  <asp:Button ID="詳細22" runat="server" Text="詳細22" />
  <asp:Button ID="詳細23" runat="server" Text="詳細23" />
  <asp:Button ID="詳細24" runat="server" Text="詳細24" />
  <asp:Button ID="詳細25" runat="server" Text="詳細25" />
  <asp:Button ID="詳細26" runat="server" Text="詳細26" />
  <asp:Button ID="詳細27" runat="server" Text="詳細27" />
  <asp:Button ID="詳細28" runat="server" Text="詳細28" />
  <asp:Button ID="詳細29" runat="server" Text="詳細29" />
  <asp:Button ID="詳細30" runat="server" Text="詳細30" />
  <asp:Button ID="詳細31" runat="server" Text="詳細31" />
  <asp:Button ID="詳細32" runat="server" Text="詳細32" />
  <asp:Button ID="詳細33" runat="server" Text="詳細33" />
  <asp:Button ID="詳細34" runat="server" Text="詳細34" />
  <asp:Button ID="詳細35" runat="server" Text="詳細35" />
  <asp:Button ID="詳細36" runat="server" Text="詳細36" />
  <asp:Button ID="詳細37" runat="server" Text="詳細37" />
  <asp:Button ID="詳細38" runat="server" Text="詳細38" />
  <asp:Button ID="詳細39" runat="server" Text="詳細39" />
  <asp:Button ID="詳細40" runat="server" Text="詳細40" />
  <asp:Button ID="詳細41" runat="server" Text="詳細41" />
  <asp:Button ID="詳細42" runat="server" Text="詳細42" />
  <asp:Button ID="詳細43" runat="server" Text="詳細43" />
  <asp:Button ID="詳細44" runat="server" Text="詳細44" />
  <asp:Button ID="詳細45" runat="server" Text="詳細45" />
  <asp:Button ID="詳細46" runat="server" Text="詳細46" />
  <asp:Button ID="詳細47" runat="server" Text="詳細47" />
  <asp:Button ID="詳細48" runat="server" Text="詳細48" />
  <asp:Button ID="詳細49" runat="server" Text="詳細49" />
  <asp:Button ID="詳細50" runat="server" Text="詳細50" />
  <asp:Button ID="詳細51" runat="server" Text="詳細51" />
  <asp:Button ID="詳細52" runat="server" Text="詳細52" />
  <asp:Button ID="詳細53" runat="server" Text="詳細53" />
  <asp:Button ID="詳細54" runat="server" Text="詳細54" />
  <asp:Button ID="詳細55" runat="server" Text="詳細55" />
  <asp:Button ID="詳細56" runat="server" Text="詳細56" />
  <asp:Button ID="詳細57" runat="server" Text="詳細57" />
  <asp:Button ID="詳細58" runat="server" Text="詳細58" />
  <asp:Button ID="詳細59" runat="server" Text="詳細59" />
  <asp:Button ID="詳細60" runat="server" Text="詳細60" />
  <asp:Button ID="詳細61" runat="server" Text="詳細61" />
  <asp:Button ID="詳細62" runat="server" Text="詳細62" />
  <asp:Button ID="詳細63" runat="server" Text="詳細63" />
  <asp:TextBox ID="様式01" runat="server" />
  <asp:TextBox ID="様式02" runat="server" />
  <asp:TextBox ID="様式03" runat="server" />
  <asp:TextBox ID="様式04" runat="server" />
  <asp:TextBox ID="様式05" runat="server" />
  <asp:TextBox ID="様式06" runat="server" />
  <asp:TextBox ID="様式07" runat="server" />
  <asp:TextBox ID="様式08" runat="server" />
  <asp:TextBox ID="様式09" runat="server" />
  <asp:TextBox ID="様式10" runat="server" />
  <asp:TextBox ID="様式11" runat="server" />
  <asp:TextBox ID="様式12" runat="server" />
  <asp:TextBox ID="様式13" runat="server" />
  <asp:TextBox ID="様式14" runat="server" />
  <asp:TextBox ID="様式15" runat="server" />
  <asp:TextBox ID="様式16" runat="server" />
  <asp:TextBox ID="様式17" runat="server" />
  <asp:TextBox ID="様式18" runat="server" />
  <asp:TextBox ID="様式19" runat="server" />
  <asp:TextBox ID="様式20" runat="server" />
  <asp:TextBox ID="様式21" runat="server" />
  <asp:TextBox ID="様式22" runat="server" />
  <asp:TextBox ID="様式23" runat="server" />
  <asp:TextBox ID="様式24" runat="server" />
  <asp:TextBox ID="様式25" runat="server" />
  <asp:TextBox ID="様式26" runat="server" />
  <asp:TextBox ID="様式27" runat="server" />
  <asp:TextBox ID="様式28" runat="server" />
  <asp:TextBox ID="様式29" runat="server" />
  <asp:TextBox ID="様式30" runat="server" />
  <asp:TextBox ID="様式31" runat="server" />
  <asp:TextBox ID="様式32" runat="server" />
  <asp:TextBox ID="様式33" runat="server" />
  <asp:TextBox ID="様式34" runat="server" />
  <asp:TextBox ID="様式35" runat="server" />
  <asp:TextBox ID="様式36" runat="server" />
  <asp:TextBox ID="様式37" runat="server" />
  <asp:TextBox ID="様式38" runat="server" />
  <asp:TextBox ID="様式39" runat="server" />
  <asp:TextBox ID="様式40" runat="server" />
  <asp:TextBox ID="様式41" runat="server" />
  <asp:TextBox ID="様式42" runat="server" />
  <asp:TextBox ID="様式43" runat="server" />
  <asp:TextBox ID="様式44" runat="server" />
  <asp:TextBox ID="様式45" runat="server" />
  <asp:TextBox ID="様式46" runat="server" />
  <asp:TextBox ID="様式47" runat="server" />
  <asp:TextBox ID="様式48" runat="server" />
  <asp:TextBox ID="様式49" runat="server" />
  <asp:TextBox ID="様式50" runat="server" />
  <asp:TextBox ID="様式51" runat="server" />
  <asp:TextBox ID="様式52" runat="server" />
  <asp:TextBox ID="様式53" runat="server" />
  <asp:TextBox ID="様式54" runat="server" />
  <asp:TextBox ID="様式55" runat="server" />
  <asp:TextBox ID="様式56" runat="server" />
  <asp:TextBox ID="様式57" runat="server" />
  <asp:TextBox ID="様式58" runat="server" />
  <asp:TextBox ID="様式59" runat="server" />
  <asp:TextBox ID="様式60" runat="server" />
  <asp:TextBox ID="様式61" runat="server" />
  <asp:TextBox ID="様式62" runat="server" />
  <asp:TextBox ID="様式63" runat="server" />
  <asp:TextBox ID="正誤01" runat="server" />
  <asp:TextBox ID="正誤02" runat="server" />
  <asp:TextBox ID="正誤03" runat="server" />
  <asp:TextBox ID="正誤04" runat="server" />
  <asp:TextBox ID="正誤05" runat="server" />
  <asp:TextBox ID="正誤06" runat="server" />
  <asp:TextBox ID="正誤07" runat="server" />
  <asp:TextBox ID="正誤08" runat="server" />
  <asp:TextBox ID="正誤09" runat="server" />
  <asp:TextBox ID="正誤10" runat="server" />
  <asp:TextBox ID="正誤11" runat="server" />
  <asp:TextBox ID="正誤12" runat="server" />
  <asp:TextBox ID="正誤13" runat="server" />
  <asp:TextBox ID="正誤14" runat="server" />
  <asp:TextBox ID="正誤15" runat="server" />
  <asp:TextBox ID="正誤16" runat="server" />
  <asp:TextBox ID="正誤17" runat="server" />
  <asp:TextBox ID="正誤18" runat="server" />
  <asp:TextBox ID="正誤19" runat="server" />
  <asp:TextBox ID="正誤20" runat="server" />
  <asp:TextBox ID="正誤21" runat="server" />
  <asp:TextBox ID="正誤22" runat="server" />
  <asp:TextBox ID="正誤23" runat="server" />
  <asp:TextBox ID="正誤24" runat="server" />
  <asp:TextBox ID="正誤25" runat="server" />
  <asp:TextBox ID="正誤26" runat="server" />
  <asp:TextBox ID="正誤27" runat="server" />
  <asp:TextBox ID="正誤28" runat="server" />
  <asp:TextBox ID="正誤29" runat="server" />
  <asp:TextBox ID="正誤30" runat="server" />
  <asp:TextBox ID="正誤31" runat="server" />
  <asp:TextBox ID="正誤32" runat="server" />
  <asp:TextBox ID="正誤33" runat="server" />
  <asp:TextBox ID="正誤34" runat="server" />
  <asp:TextBox ID="正誤35" runat="server" />
  <asp:TextBox ID="正誤36" runat="server" />
  <asp:TextBox ID="正誤37" runat="server" />
  <asp:TextBox ID="正誤38" runat="server" />
  <asp:TextBox ID="正誤39" runat="server" />
  <asp:TextBox ID="正誤40" runat="server" />
  <asp:TextBox ID="正誤41" runat="server" />
  <asp:TextBox ID="正誤42" runat="server" />
  <asp:TextBox ID="正誤43" runat="server" />
  <asp:TextBox ID="正誤44" runat="server" />
  <asp:TextBox ID="正誤45" runat="server" />
  <asp:TextBox ID="正誤46" runat="server" />
  <asp:TextBox ID="正誤47" runat="server" />
  <asp:TextBox ID="正誤48" runat="server" />
  <asp:TextBox ID="正誤49" runat="server" />
  <asp:TextBox ID="正誤50" runat="server" />
  <asp:TextBox ID="正誤51" runat="server" />
  <asp:TextBox ID="正誤52" runat="server" />
  <asp:TextBox ID="正誤53" runat="server" />
  <asp:TextBox ID="正誤54" runat="server" />
  <asp:TextBox ID="正誤55" runat="server" />
  <asp:TextBox ID="正誤56" runat="server" />
  <asp:TextBox ID="正誤57" runat="server" />
  <asp:TextBox ID="正誤58" runat="server" />
  <asp:TextBox ID="正誤59" runat="server" />
  <asp:TextBox ID="正誤60" runat="server" />
  <asp:TextBox ID="正誤61" runat="server" />
  <asp:TextBox ID="正誤62" runat="server" />
  <asp:TextBox ID="正誤63" runat="server" />
  <asp:TextBox ID="KBN01" runat="server" />
  <asp:TextBox ID="KBN02" runat="server" />
  <asp:TextBox ID="KBN03" runat="server" />
  <asp:TextBox ID="KBN04" runat="server" />
  <asp:TextBox ID="KBN05" runat="server" />
  <asp:TextBox ID="KBN06" runat="server" />
  <asp:TextBox ID="KBN07" runat="server" />
  <asp:TextBox ID="KBN08" runat="server" />
  <asp:TextBox ID="KBN09" runat="server" />
  <asp:TextBox ID="KBN10" runat="server" />
  <asp:TextBox ID="KBN11" runat="server" />
  <asp:TextBox ID="KBN12" runat="server" />
  <asp:TextBox ID="KBN13" runat="server" />
  <asp:TextBox ID="KBN14" runat="server" />
  <asp:TextBox ID="KBN15" runat="server" />
  <asp:TextBox ID="KBN16" runat="server" />
  <asp:TextBox ID="KBN17" runat="server" />
  <asp:TextBox ID="KBN18" runat="server" />
  <asp:TextBox ID="KBN19" runat="server" />
  <asp:TextBox ID="KBN20" runat="server" />
  <asp:TextBox ID="KBN21" runat="server" />
  <asp:TextBox ID="KBN22" runat="server" />
  <asp:TextBox ID="KBN23" runat="server" />
  <asp:TextBox ID="KBN24" runat="server" />
  <asp:TextBox ID="KBN25" runat="server" />
  <asp:TextBox ID="KBN26" runat="server" />
  <asp:TextBox ID="KBN27" runat="server" />
  <asp:TextBox ID="KBN28" runat="server" />
  <asp:TextBox ID="KBN29" runat="server" />
  <asp:TextBox ID="KBN30" runat="server" />
  <asp:TextBox ID="KBN31" runat="server" />
  <asp:TextBox ID="KBN32" runat="server" />
  <asp:TextBox ID="KBN33" runat="server" />
  <asp:TextBox ID="KBN34" runat="server" />
  <asp:TextBox ID="KBN35" runat="server" />
  <asp:TextBox ID="KBN36" runat="server" />
  <asp:TextBox ID="KBN37" runat="server" />
  <asp:TextBox ID="KBN38" runat="server" />
  <asp:TextBox ID="KBN39" runat="server" />
  <asp:TextBox ID="KBN40" runat="server" />
  <asp:TextBox ID="KBN41" runat="server" />
  <asp:TextBox ID="KBN42" runat="server" />
  <asp:TextBox ID="KBN43" runat="server" />
  <asp:TextBox ID="KBN44" runat="server" />
  <asp:TextBox ID="KBN45" runat="server" />
  <asp:TextBox ID="KBN46" runat="server" />
  <asp:TextBox ID="KBN47" runat="server" />
  <asp:TextBox ID="KBN48" runat="server" />
  <asp:TextBox ID="KBN49" runat="server" />
  <asp:TextBox ID="KBN50" runat="server" />
  <asp:TextBox ID="KBN51" runat="server" />
  <asp:TextBox ID="KBN52" runat="server" />
  <asp:TextBox ID="KBN53" runat="server" />
  <asp:TextBox ID="KBN54" runat="server" />
  <asp:TextBox ID="KBN55" runat="server" />
  <asp:TextBox ID="KBN56" runat="server" />
  <asp:TextBox ID="KBN57" runat="server" />
  <asp:TextBox ID="KBN58" runat="server" />
  <asp:TextBox ID="KBN59" runat="server" />
  <asp:TextBox ID="KBN60" runat="server" />
  <asp:TextBox ID="KBN61" runat="server" />
  <asp:TextBox ID="KBN62" runat="server" />
  <asp:TextBox ID="KBN63" runat="server" />
  <asp:Button ID="終了" runat="server" Text="終了" />
  <asp:Button ID="全エラー1" runat="server" Text="全エラー1" />
  <asp:Button ID="全エラー2" runat="server" Text="全エラー2" />
  <asp:Label ID="TCD" runat="server" />
  <asp:Label ID="TNM" runat="server" />
  <asp:Label ID="HCD" runat="server" />
  <asp:Label ID="HNM" runat="server" />
  <asp:Label ID="Label269" runat="server" />
  <asp:Label ID="Label270" runat="server" />
</form>
</body>
</html>
