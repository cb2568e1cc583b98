<%@ Page Language="C#" AutoEventWireup="false" Inherits="KLTAN13.TKMENU" %>
<!DOCTYPE html>
<html>
<head runat="server">
  <meta charset="utf-8" />
  <title>TKMENU</title>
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
  <asp:Label ID="Label3" runat="server" />
  <asp:Label ID="Label6" runat="server" />
  <asp:Label ID="Label1" runat="server" />
  <asp:Label ID="Label4" runat="server" />
  <asp:Label ID="Label5" runat="server" />
  <asp:Label ID="作成MSG" runat="server" />
  <asp:DropDownList ID="NenGetsuY" runat="server" AutoPostBack="true" />
  <asp:DropDownList ID="NenGetsuM" runat="server" AutoPostBack="true" />
  <asp:TextBox ID="TCD" runat="server" />
  <asp:TextBox ID="TNM" runat="server" />
  <asp:Button ID="ヘルプ" runat="server" Text="ヘルプ" />
  <asp:Button ID="終了" runat="server" Text="終了" />
  <asp:ScriptManager ID="ScriptManager1" runat="server" />
  <asp:UpdatePanel ID="UpdatePanel1" runat="server">
    <ContentTemplate>
      <asp:TextBox ID="HCD" runat="server" AutoPostBack="true" />
      <asp:TextBox ID="HNM" runat="server" />
      <asp:Label ID="ﾁｪｯｸ日時" runat="server" />
      <asp:Label ID="印刷日時" runat="server" />
      <asp:TextBox ID="開始月" runat="server" />
      <asp:TextBox ID="終了月" runat="server" />
      <asp:RadioButton ID="処理1" runat="server" Text="入力" GroupName="処理区分" AutoPostBack="true" />
      <asp:RadioButton ID="処理2" runat="server" Text="更新" GroupName="処理区分" AutoPostBack="true" />
      <asp:RadioButton ID="処理3" runat="server" Text="印刷" GroupName="処理区分" AutoPostBack="true" />
      <asp:RadioButton ID="処理4" runat="server" Text="ＣＳＶ出力" GroupName="処理区分" AutoPostBack="true" />
      <asp:RadioButton ID="被保1" runat="server" Text="全体" GroupName="被保" AutoPostBack="true" />
      <asp:RadioButton ID="被保2" runat="server" Text="前期高齢者分" GroupName="被保" AutoPostBack="true" />
      <asp:RadioButton ID="被保3" runat="server" Text="70歳以上一般分" GroupName="被保" AutoPostBack="true" />
      <asp:RadioButton ID="被保4" runat="server" Text="70歳以上現役並み所得者分" GroupName="被保" AutoPostBack="true" />
      <asp:RadioButton ID="被保5" runat="server" Text="未就学児分" GroupName="被保" AutoPostBack="true" />
      <asp:TextBox ID="状況1" runat="server" />
      <asp:TextBox ID="状況2" runat="server" />
      <asp:TextBox ID="状況3" runat="server" />
      <asp:TextBox ID="矢1" runat="server" />
      <asp:TextBox ID="矢2" runat="server" />
      <asp:Button ID="様V10" runat="server" Text="様V10" />
      <asp:Button ID="様V21" runat="server" Text="様V21" />
      <asp:Button ID="様V88A" runat="server" Text="様V88A" />
      <asp:Button ID="様V88N" runat="server" Text="様V88N" />
      <asp:Button ID="様V41" runat="server" Text="様V41" />
      <asp:Button ID="様V51" runat="server" Text="様V51" />
      <asp:Button ID="様V80" runat="server" Text="様V80" />
      <asp:Button ID="様V81" runat="server" Text="様V81" />
      <asp:Button ID="様V82N" runat="server" Text="様V82N" />
      <asp:Button ID="様V82A" runat="server" Text="様V82A" />
      <asp:Button ID="様V86" runat="server" Text="様V86" />
      <asp:Button ID="様V87" runat="server" Text="様V87" />
      <asp:Button ID="様V88" runat="server" Text="様V88" />
      <asp:Button ID="様V89A" runat="server" Text="様V89A" />
      <asp:Button ID="様V89N" runat="server" Text="様V89N" />
      <asp:Button ID="様N10" runat="server" Text="様N10" />
      <asp:Button ID="様N21" runat="server" Text="様N21" />
      <asp:Button ID="様N88A" runat="server" Text="様N88A" />
      <asp:Button ID="様N88N" runat="server" Text="様N88N" />
      <asp:Button ID="様N41" runat="server" Text="様N41" />
      <asp:Button ID="様N51" runat="server" Text="様N51" />
      <asp:Button ID="様N80" runat="server" Text="様N80" />
      <asp:Button ID="様N81" runat="server" Text="様N81" />
      <asp:Button ID="様N82N" runat="server" Text="様N82N" />
      <asp:Button ID="様N82A" runat="server" Text="様N82A" />
      <asp:Button ID="様N86" runat="server" Text="様N86" />
      <asp:Button ID="様N87" runat="server" Text="様N87" />
      <asp:Button ID="様N88" runat="server" Text="様N88" />
      <asp:Button ID="様N89A" runat="server" Text="様N89A" />
      <asp:Button ID="様N89N" runat="server" Text="様N89N" />
      <asp:Label ID="有無V10" runat="server" />
      <asp:Label ID="有無V21" runat="server" />
      <asp:Label ID="有無V88A" runat="server" />
      <asp:Label ID="有無V88N" runat="server" />
      <asp:Label ID="有無V41" runat="server" />
      <asp:Label ID="有無V51" runat="server" />
      <asp:Label ID="有無V80" runat="server" />
      <asp:Label ID="有無V81" runat="server" />
      <asp:Label ID="有無V82N" runat="server" />
      <asp:Label ID="有無V82A" runat="server" />
      <asp:Label ID="有無V86" runat="server" />
      <asp:Label ID="有無V87" runat="server" />
      <asp:Label ID="有無V88" runat="server" />
      <asp:Label ID="有無V89A" runat="server" />
      <asp:Label ID="有無V89N" runat="server" />
      <asp:Label ID="有無N10" runat="server" />
      <asp:Label ID="有無N21" runat="server" />
      <asp:Label ID="有無N88A" runat="server" />
      <asp:Label ID="有無N88N" runat="server" />
      <asp:Label ID="有無N41" runat="server" />
      <asp:Label ID="有無N51" runat="server" />
      <asp:Label ID="有無N80" runat="server" />
      <asp:Label ID="有無N81" runat="server" />
      <asp:Label ID="有無N82N" runat="server" />
      <asp:Label ID="有無N82A" runat="server" />
      <asp:Label ID="有無N86" runat="server" />
      <asp:Label ID="有無N87" runat="server" />
      <asp:Label ID="有無N88" runat="server" />
      <asp:Label ID="有無N89A" runat="server" />
      <asp:Label ID="有無N89N" runat="server" />
      <asp:CheckBox ID="SEL_001" runat="server" Text="Ｖ表No.1" AutoPostBack="true" />
      <asp:CheckBox ID="SEL_002" runat="server" Text="Ｖ表No.1" AutoPostBack="true" />
      <asp:CheckBox ID="SEL_003" runat="server" Text="Ｖ表No.1" AutoPostBack="true" />
      <asp:CheckBox ID="SEL_004" runat="server" Text="Ｖ表No.1" AutoPostBack="true" />
      <asp:CheckBox ID="SEL_005" runat="server" Text="Ｖ表No.2" AutoPostBack="true" />
      <asp:CheckBox ID="SEL_006" runat="server" Text="Ｖ表No.2" AutoPostBack="true" />
      <asp:CheckBox ID="SEL_007" runat="server" Text="Ｖ表No.2" AutoPostBack="true" />
      <asp:CheckBox ID="SEL_008" runat="server" Text="Ｖ表No.3" AutoPostBack="true" />
      <asp:CheckBox ID="SEL_009" runat="server" Text="Ｖ表No.3" AutoPostBack="true" />
      <asp:CheckBox ID="SEL_010" runat="server" Text="Ｖ表No.3" AutoPostBack="true" />
      <asp:CheckBox ID="SEL_011" runat="server" Text="Ｖ表No.3" AutoPostBack="true" />
      <asp:CheckBox ID="SEL_012" runat="server" Text="Ｖ表No.4" AutoPostBack="true" />
      <asp:CheckBox ID="SEL_013" runat="server" Text="Ｖ表No.4" AutoPostBack="true" />
      <asp:CheckBox ID="SEL_027" runat="server" Text="Ｖ表No.4" />
      <asp:CheckBox ID="SEL_028" runat="server" Text="Ｖ表No.4" />
      <asp:CheckBox ID="SEL_014" runat="server" Text="Ｎ表No.1" AutoPostBack="true" />
      <asp:CheckBox ID="SEL_015" runat="server" Text="Ｎ表No.1" AutoPostBack="true" />
      <asp:CheckBox ID="SEL_016" runat="server" Text="Ｎ表No.1" AutoPostBack="true" />
      <asp:CheckBox ID="SEL_017" runat="server" Text="Ｎ表No.1" AutoPostBack="true" />
      <asp:CheckBox ID="SEL_018" runat="server" Text="Ｎ表No.2" AutoPostBack="true" />
      <asp:CheckBox ID="SEL_019" runat="server" Text="Ｎ表No.2" AutoPostBack="true" />
      <asp:CheckBox ID="SEL_020" runat="server" Text="Ｎ表No.2" AutoPostBack="true" />
      <asp:CheckBox ID="SEL_021" runat="server" Text="Ｎ表No.2" AutoPostBack="true" />
      <asp:CheckBox ID="SEL_022" runat="server" Text="Ｎ表No.3" AutoPostBack="true" />
      <asp:CheckBox ID="SEL_023" runat="server" Text="Ｎ表No.3" AutoPostBack="true" />
      <asp:CheckBox ID="SEL_024" runat="server" Text="Ｎ表No.3" AutoPostBack="true" />
      <asp:CheckBox ID="SEL_025" runat="server" Text="Ｎ表No.3" AutoPostBack="true" />
      <asp:CheckBox ID="SEL_026" runat="server" Text="Ｎ表No.4" AutoPostBack="true" />
      <asp:CheckBox ID="SEL_029" runat="server" Text="Ｎ表No.4" />
      <asp:CheckBox ID="SEL_030" runat="server" Text="Ｎ表No.4" />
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
  <script type="text/javascript">
    // What the code behind leaves for the page to do: a step in 処理 is carried out by Button3 (which
    // sends the file when the step is ダウンロード), a message in MSG_STR is shown.
    function nextStep() {
      var msg = document.getElementById('MSG_STR'), step = document.getElementById('処理');
      if (msg.value != '') { alert(msg.value); msg.value = ''; }
      if (step.value != '') { document.getElementById('Button3').click(); step.value = ''; }
    }
    Sys.Application.add_load(nextStep);
  </script>
</form>
</body>
</html>
