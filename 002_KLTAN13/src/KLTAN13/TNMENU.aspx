<%@ Page Language="C#" AutoEventWireup="false" Inherits="KLTAN13.TNMENU" %>
<!DOCTYPE html>
<html>
<head runat="server">
  <meta charset="utf-8" />
  <title>TNMENU</title>
</head>
<body>
<form id="form1" runat="server">
  <asp:Button ID="ButtonDefault" runat="server" Text="ButtonDefault" />
  <asp:Label ID="Label2" runat="server" />
  <asp:Label ID="Label10" runat="server" />
  <asp:Label ID="Label11" runat="server" />
  <asp:Label ID="Label16" runat="server" />
  <asp:Label ID="Label9" runat="server" />
  <asp:Label ID="Label17" runat="server" />
  <asp:Label ID="Label19" runat="server" />
  <asp:Label ID="Label20" runat="server" />
  <asp:Label ID="Label21" runat="server" />
  <asp:Label ID="Label1" runat="server" />
  <asp:Label ID="作成MSG" runat="server" />
  <asp:TextBox ID="NENDO" runat="server" />
  <asp:TextBox ID="TCD" runat="server" />
  <asp:TextBox ID="TNM" runat="server" />
  <asp:Button ID="ヘルプ" runat="server" Text="ヘルプ" />
  <asp:Button ID="データ入出力" runat="server" Text="データ入出力" />
  <asp:Button ID="終了" runat="server" Text="終了" />
  <asp:ScriptManager ID="ScriptManager1" runat="server" />
  <asp:UpdatePanel ID="UpdatePanel1" runat="server">
    <ContentTemplate>
      <asp:TextBox ID="HCD" runat="server" AutoPostBack="true" />
      <asp:TextBox ID="HNM" runat="server" />
      <asp:Label ID="ﾁｪｯｸ日時" runat="server" />
      <asp:Label ID="印刷日時" runat="server" />
      <asp:RadioButton ID="処理1" runat="server" Text="集計" GroupName="処理区分" AutoPostBack="true" />
      <asp:RadioButton ID="処理2" runat="server" Text="入力" GroupName="処理区分" AutoPostBack="true" />
      <asp:RadioButton ID="処理3" runat="server" Text="チェック" GroupName="処理区分" AutoPostBack="true" />
      <asp:RadioButton ID="処理4" runat="server" Text="印刷" GroupName="処理区分" AutoPostBack="true" />
      <asp:RadioButton ID="被保1" runat="server" Text="全体" GroupName="被保" AutoPostBack="true" />
      <asp:RadioButton ID="被保2" runat="server" Text="前期高齢者分" GroupName="被保" AutoPostBack="true" />
      <asp:RadioButton ID="被保3" runat="server" Text="70歳以上一般分" GroupName="被保" AutoPostBack="true" />
      <asp:RadioButton ID="被保4" runat="server" Text="70歳以上現役並み所得者分" GroupName="被保" AutoPostBack="true" />
      <asp:RadioButton ID="被保5" runat="server" Text="未就学児分" GroupName="被保" AutoPostBack="true" />
      <asp:TextBox ID="状況1" runat="server" />
      <asp:TextBox ID="状況2" runat="server" />
      <asp:TextBox ID="状況3" runat="server" />
      <asp:TextBox ID="状況4" runat="server" />
      <asp:TextBox ID="状況5" runat="server" />
      <asp:TextBox ID="矢1" runat="server" />
      <asp:TextBox ID="矢2" runat="server" />
      <asp:TextBox ID="矢3" runat="server" />
      <asp:TextBox ID="矢4" runat="server" />
      <asp:Button ID="年V" runat="server" Text="年V" />
      <asp:Button ID="年N" runat="server" Text="年N" />
      <asp:Button ID="年U" runat="server" Text="年U" />
      <asp:Button ID="年W" runat="server" Text="年W" />
      <asp:Button ID="年M" runat="server" Text="年M" />
      <asp:Label ID="有無V" runat="server" />
      <asp:Label ID="有無N" runat="server" />
      <asp:Label ID="有無U" runat="server" />
      <asp:Label ID="有無W" runat="server" />
      <asp:Label ID="有無M" runat="server" />
      <asp:CheckBox ID="SEL_001" runat="server" Text="別表Ｖ表" AutoPostBack="true" />
      <asp:CheckBox ID="SEL_002" runat="server" Text="別表Ｎ表" AutoPostBack="true" />
      <asp:CheckBox ID="SEL_003" runat="server" Text="別表Ｕ表" AutoPostBack="true" />
      <asp:CheckBox ID="SEL_004" runat="server" Text="入所老人" AutoPostBack="true" />
      <asp:CheckBox ID="SEL_005" runat="server" Text="別表Ｍ表" AutoPostBack="true" />
      <asp:Button ID="一括処理" runat="server" Text="一括処理" />
    </ContentTemplate>
  </asp:UpdatePanel>
  <asp:UpdatePanel ID="UpdatePanel2" runat="server">
    <ContentTemplate>
      <asp:Button ID="DummyButton" runat="server" Text="DummyButton" />
      <ajaxToolkit:ModalPopupExtender ID="実行中" runat="server" TargetControlID="DummyButton" PopupControlID="実行中Dialog" />
      <asp:Panel ID="実行中Dialog" runat="server">
        <asp:Panel ID="panel99" runat="server">
          <asp:Image ID="Image2" runat="server" />
        </asp:Panel>
      </asp:Panel>
      <asp:Button ID="Button3" runat="server" Text="Button3" />
      <asp:HiddenField ID="userid" runat="server" />
      <asp:HiddenField ID="menu" runat="server" />
      <asp:HiddenField ID="年度_SV" runat="server" />
      <asp:HiddenField ID="TUKI1_SV" runat="server" />
      <asp:HiddenField ID="TUKI2_SV" runat="server" />
      <asp:HiddenField ID="TCD_SV" runat="server" />
      <asp:HiddenField ID="HCD_SV" runat="server" />
      <asp:HiddenField ID="HNM_SV" runat="server" />
      <asp:HiddenField ID="処理" runat="server" />
      <asp:HiddenField ID="DWNAME" runat="server" />
      <asp:HiddenField ID="DWPATH" runat="server" />
      <asp:HiddenField ID="様式" runat="server" />
      <asp:HiddenField ID="CSV" runat="server" />
      <asp:HiddenField ID="MSG_STR" runat="server" />
      <asp:HiddenField ID="MSG_KBN" runat="server" />
      <asp:HiddenField ID="様式名称" runat="server" />
    </ContentTemplate>
    <Triggers>
      <asp:PostBackTrigger ControlID="Button3" />
    </Triggers>
  </asp:UpdatePanel>
</form>
</body>
</html>
