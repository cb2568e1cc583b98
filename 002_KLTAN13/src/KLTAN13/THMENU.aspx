<%@ Page Language="C#" AutoEventWireup="false" Inherits="KLTAN13.THMENU" %>
<!DOCTYPE html>
<html>
<head runat="server">
  <meta charset="utf-8" />
  <title>THMENU</title>
</head>
<body>
<form id="form1" runat="server">
  <asp:ScriptManager ID="ScriptManager1" runat="server" />
  <asp:Button ID="ButtonDefault" runat="server" Text="ButtonDefault" />
  <asp:Label ID="Label1" runat="server" />
  <asp:TextBox ID="NENDO" runat="server" />
  <asp:TextBox ID="TUKI" runat="server" />
  <asp:TextBox ID="TCD" runat="server" />
  <asp:TextBox ID="TNM" runat="server" />
  <asp:TextBox ID="HCD" runat="server" />
  <asp:TextBox ID="HNM" runat="server" />
  <asp:Label ID="Label5" runat="server" />
  <asp:Label ID="Label2" runat="server" />
  <asp:Label ID="Label6" runat="server" />
  <asp:Label ID="Label11" runat="server" />
  <asp:RadioButton ID="処理1" runat="server" Text="地単月報基礎" GroupName="処理" AutoPostBack="true" />
  <asp:RadioButton ID="処理2" runat="server" Text="地単月報" GroupName="処理" AutoPostBack="true" />
  <asp:RadioButton ID="処理3" runat="server" Text="地単年報" GroupName="処理" AutoPostBack="true" />
  <asp:CheckBox ID="CHK101" runat="server" Text="Ｖ表No.1" AutoPostBack="true" />
  <asp:CheckBox ID="CHK102" runat="server" Text="Ｖ表No.2" AutoPostBack="true" />
  <asp:CheckBox ID="CHK103" runat="server" Text="Ｖ表No.3" AutoPostBack="true" />
  <asp:CheckBox ID="CHK104" runat="server" Text="Ｖ表No.4" AutoPostBack="true" />
  <asp:CheckBox ID="CHK105" runat="server" Text="Ｎ表No.1" AutoPostBack="true" />
  <asp:CheckBox ID="CHK106" runat="server" Text="Ｎ表No.2" AutoPostBack="true" />
  <asp:CheckBox ID="CHK107" runat="server" Text="Ｎ表No.3" AutoPostBack="true" />
  <asp:CheckBox ID="CHK108" runat="server" Text="Ｎ表No.4" AutoPostBack="true" />
  <asp:CheckBox ID="CHK201" runat="server" Text="別表Ｖ表" AutoPostBack="true" />
  <asp:CheckBox ID="CHK202" runat="server" Text="別表Ｎ表" AutoPostBack="true" />
  <asp:CheckBox ID="CHK203" runat="server" Text="別表Ｕ表" AutoPostBack="true" />
  <asp:CheckBox ID="CHK204" runat="server" Text="入所老人" AutoPostBack="true" />
  <asp:CheckBox ID="CHK205" runat="server" Text="経理別表" AutoPostBack="true" />
  <asp:CheckBox ID="CHK206" runat="server" Text="Ｃ表" AutoPostBack="true" />
  <asp:CheckBox ID="CHK207" runat="server" Text="Ｆ表本人" AutoPostBack="true" />
  <asp:CheckBox ID="CHK208" runat="server" Text="Ｆ表家族" AutoPostBack="true" />
  <asp:CheckBox ID="CHK301" runat="server" Text="別表Ｖ表" AutoPostBack="true" />
  <asp:CheckBox ID="CHK302" runat="server" Text="別表Ｎ表" AutoPostBack="true" />
  <asp:CheckBox ID="CHK303" runat="server" Text="別表Ｕ表" AutoPostBack="true" />
  <asp:CheckBox ID="CHK304" runat="server" Text="入所老人" AutoPostBack="true" />
  <asp:CheckBox ID="CHK305" runat="server" Text="別表Ｍ表" AutoPostBack="true" />
  <asp:Label ID="Label25" runat="server" />
  <asp:Label ID="Label26" runat="server" />
  <asp:TextBox ID="SYM" runat="server" />
  <asp:TextBox ID="EYM" runat="server" />
  <asp:Label ID="Label29" runat="server" />
  <asp:Label ID="Label30" runat="server" />
  <asp:TextBox ID="SYY" runat="server" />
  <asp:TextBox ID="EYY" runat="server" />
  <asp:Label ID="Label33" runat="server" />
  <asp:Label ID="Label34" runat="server" />
  <asp:Button ID="削除" runat="server" Text="削除" />
  <asp:Button ID="全選択" runat="server" Text="全選択" />
  <asp:Button ID="全解除" runat="server" Text="全解除" />
  <asp:Button ID="終了" runat="server" Text="終了" />
</form>
</body>
</html>
