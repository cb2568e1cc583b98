<%@ Page Language="C#" AutoEventWireup="false" Inherits="KLTAN13.FDGTMENU3" %>
<!DOCTYPE html>
<html>
<head runat="server">
  <meta charset="utf-8" />
  <title>FDGTMENU3</title>
</head>
<body id="bodyid" runat="server">
<form id="form1" runat="server">
  <asp:Label ID="Label1" runat="server" />
  <asp:Label ID="Label5" runat="server" />
  <asp:Label ID="年月" runat="server" />
  <asp:Label ID="Label6" runat="server" />
  <asp:Label ID="TCD" runat="server" />
  <asp:TextBox ID="TNAME" runat="server" />
  <asp:ScriptManager ID="ScriptManager1" runat="server" />
  <asp:UpdatePanel ID="UpdatePanel2" runat="server">
    <ContentTemplate>
      <asp:Label ID="Label20" runat="server" />
      <asp:FileUpload ID="FileUp市" runat="server" />
      <asp:FileUpload ID="FileUp県" runat="server" />
    </ContentTemplate>
  </asp:UpdatePanel>
  <asp:UpdatePanel ID="UpdatePanel1" runat="server">
    <ContentTemplate>
      <asp:Label ID="Label9" runat="server" />
      <asp:Label ID="HCD" runat="server" />
      <asp:TextBox ID="HNAME" runat="server" />
      <asp:Label ID="Label12" runat="server" />
      <asp:CheckBox ID="圧縮ファイル" runat="server" Text="圧縮ファイル" AutoPostBack="true" />
      <asp:CheckBox ID="ﾈｯﾄﾜｰｸ報告" runat="server" Text="ﾈｯﾄﾜｰｸ報告" AutoPostBack="true" />
      <asp:Label ID="Label4" runat="server" />
      <asp:Label ID="Label7" runat="server" />
      <asp:Label ID="処理1" runat="server" />
      <asp:Label ID="Label24" runat="server" />
      <asp:TextBox ID="開始年月" runat="server" />
      <asp:Label ID="Label25" runat="server" />
      <asp:TextBox ID="終了年月" runat="server" />
      <asp:Label ID="Label26" runat="server" />
      <asp:RadioButton ID="入出1" runat="server" Text="データ出力" GroupName="入出" AutoPostBack="true" />
      <asp:RadioButton ID="入出2" runat="server" Text="データ入力" GroupName="入出" AutoPostBack="true" />
      <asp:Label ID="Label37" runat="server" />
      <asp:RadioButton ID="出力先1" runat="server" Text="都道府県への報告" GroupName="出力先" />
      <asp:RadioButton ID="出力先2" runat="server" Text="ダウンロード" GroupName="出力先" />
      <asp:Label ID="Label31" runat="server" />
      <asp:RadioButton ID="保険者1" runat="server" Text="保険者ごと" GroupName="保険者" AutoPostBack="true" />
      <asp:RadioButton ID="保険者2" runat="server" Text="全保険者" GroupName="保険者" AutoPostBack="true" />
      <asp:Label ID="Label36" runat="server" />
      <asp:RadioButton ID="様式1" runat="server" Text="報告書形式" GroupName="様式" AutoPostBack="true" />
      <asp:RadioButton ID="様式2" runat="server" Text="個々にON" GroupName="様式" AutoPostBack="true" />
      <asp:CheckBox ID="月報Ａ表" runat="server" Text="月報Ａ表" />
      <asp:CheckBox ID="月報Ｂ表" runat="server" Text="月報Ｂ表" />
      <asp:CheckBox ID="月報Ｃ表" runat="server" Text="月報Ｃ表" />
      <asp:CheckBox ID="月報Ｄ表" runat="server" Text="月報Ｄ表" />
      <asp:CheckBox ID="月報Ｅ表" runat="server" Text="月報Ｅ表" AutoPostBack="true" />
      <asp:CheckBox ID="月報Ｆ表" runat="server" Text="月報Ｆ表" />
      <asp:CheckBox ID="月報Ｖ表" runat="server" Text="月報Ｖ表" />
      <asp:CheckBox ID="月報Ｎ表" runat="server" Text="月報Ｎ表" />
      <asp:CheckBox ID="月報Ｕ表" runat="server" Text="月報Ｕ表" />
      <asp:CheckBox ID="月報Ｗ表" runat="server" Text="月報Ｗ表" />
      <asp:Label ID="Label40" runat="server" />
      <asp:RadioButton ID="状況1" runat="server" GroupName="状況" />
      <asp:RadioButton ID="状況2" runat="server" GroupName="状況" />
      <asp:Button ID="事業月報保険者" runat="server" Text="事業月報保険者" />
      <asp:Button ID="報告ボタン" runat="server" Text="報告ボタン" />
      <asp:Button ID="条件ボタン" runat="server" Text="条件ボタン" />
      <asp:Button ID="終了" runat="server" Text="終了" />
    </ContentTemplate>
    <Triggers>
      <asp:PostBackTrigger ControlID="事業月報保険者" />
    </Triggers>
  </asp:UpdatePanel>
  <asp:UpdatePanel ID="UpdatePanel3" runat="server">
    <ContentTemplate>
      <asp:Button ID="DummyButton" runat="server" Text="DummyButton" />
      <ajaxToolkit:ModalPopupExtender ID="確認YesNo" runat="server" TargetControlID="DummyButton" PopupControlID="pnl確認YesNo" />
      <ajaxToolkit:ModalPopupExtender ID="実行中" runat="server" TargetControlID="DummyButton" PopupControlID="実行中Dialog" />
      <ajaxToolkit:ModalPopupExtender ID="終了確認" runat="server" TargetControlID="DummyButton" PopupControlID="pnl終了確認" />
      <asp:Panel ID="pnl確認YesNo" runat="server">
        <asp:Panel ID="Panel9" runat="server">
          <asp:Panel ID="Panel5" runat="server">
            <asp:Label ID="Label3" runat="server" />
          </asp:Panel>
        </asp:Panel>
        <asp:Panel ID="Panel7" runat="server">
          <asp:Label ID="確認MES1" runat="server" />
          <asp:Label ID="確認MES2" runat="server" />
          <asp:Button ID="確認YES" runat="server" Text="確認YES" OnClientClick="document.getElementById('Button2').click(); return false;" />
          <asp:Button ID="確認NO" runat="server" Text="確認NO" OnClientClick="document.getElementById('Button4').click(); return false;" />
        </asp:Panel>
      </asp:Panel>
      <asp:Panel ID="実行中Dialog" runat="server">
        <asp:Panel ID="panel99" runat="server">
          <asp:Image ID="Image2" runat="server" />
        </asp:Panel>
      </asp:Panel>
      <asp:Panel ID="pnl終了確認" runat="server">
        <asp:Panel ID="Panel2" runat="server">
          <asp:Panel ID="Panel3" runat="server">
            <asp:Label ID="Label2" runat="server" />
          </asp:Panel>
        </asp:Panel>
        <asp:Panel ID="Panel4" runat="server">
          <asp:Label ID="確認MES21" runat="server" />
          <asp:Label ID="確認MES22" runat="server" />
          <asp:Button ID="Button1" runat="server" Text="Button1" />
        </asp:Panel>
      </asp:Panel>
      <asp:Button ID="Button2" runat="server" Text="Button2" />
      <asp:Button ID="Button3" runat="server" Text="Button3" />
      <asp:Button ID="Button4" runat="server" Text="Button4" />
      <asp:HiddenField ID="userid" runat="server" />
      <asp:HiddenField ID="menu" runat="server" />
      <asp:HiddenField ID="ｽｳﾁ16" runat="server" />
      <asp:HiddenField ID="ｽｳﾁ21" runat="server" />
      <asp:HiddenField ID="opt1" runat="server" />
      <asp:HiddenField ID="運用" runat="server" />
      <asp:HiddenField ID="ﾈｯﾄ選択" runat="server" />
      <asp:HiddenField ID="NETWORK" runat="server" />
      <asp:HiddenField ID="NETREPORT" runat="server" />
      <asp:HiddenField ID="処理" runat="server" />
      <asp:HiddenField ID="YES処理" runat="server" />
      <asp:HiddenField ID="NO処理" runat="server" />
      <asp:HiddenField ID="確認番号" runat="server" />
      <asp:HiddenField ID="DWNAME" runat="server" />
      <asp:HiddenField ID="DWPATH" runat="server" />
      <asp:HiddenField ID="ﾌﾛｯﾋﾟｨF" runat="server" />
      <asp:HiddenField ID="特ﾁｪｯｸF" runat="server" />
      <asp:HiddenField ID="TCD_SV" runat="server" />
      <asp:HiddenField ID="HCD_SV" runat="server" />
      <asp:HiddenField ID="年度_SV" runat="server" />
      <asp:HiddenField ID="MSG_STR" runat="server" />
      <asp:HiddenField ID="MSG_KBN" runat="server" />
    </ContentTemplate>
    <Triggers>
      <asp:PostBackTrigger ControlID="Button3" />
    </Triggers>
  </asp:UpdatePanel>
  <script type="text/javascript">
    // What the code behind leaves for the page to do: a step in 処理 is carried out by Button3 (which
    // sends the file when the step is ダウンロード), a message in MSG_STR is shown. 確認YES / 確認NO
    // answer with Button2 / Button4; the start button posts the whole form, so a chosen file goes with it.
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
