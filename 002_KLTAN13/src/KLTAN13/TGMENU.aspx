<%@ Page Language="C#" AutoEventWireup="false" Inherits="KLTAN13.TGMENU" %>
<!DOCTYPE html>
<html>
<head runat="server">
  <meta charset="utf-8" />
  <title>TGMENU</title>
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
  <asp:Label ID="Label8" runat="server" />
  <asp:Label ID="Label12" runat="server" />
  <asp:Label ID="Label13" runat="server" />
  <asp:Label ID="Label4" runat="server" />
  <asp:Label ID="Label5" runat="server" />
  <asp:Label ID="Label7" runat="server" />
  <asp:Label ID="下表MSG" runat="server" />
  <asp:Label ID="作成MSG" runat="server" />
  <asp:DropDownList ID="NenGetsuY" runat="server" AutoPostBack="true" />
  <asp:DropDownList ID="NenGetsuM" runat="server" AutoPostBack="true" />
  <asp:TextBox ID="TCD" runat="server" />
  <asp:TextBox ID="TNM" runat="server" />
  <asp:Button ID="ヘルプ" runat="server" Text="ヘルプ" />
  <asp:Button ID="データ入出力" runat="server" Text="データ入出力" />
  <asp:Button ID="月報チェック" runat="server" Text="月報チェック" />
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
      <asp:RadioButton ID="処理1" runat="server" Text="新入力" GroupName="処理区分" AutoPostBack="true" />
      <asp:RadioButton ID="処理2" runat="server" Text="訂正" GroupName="処理区分" AutoPostBack="true" />
      <asp:RadioButton ID="処理3" runat="server" Text="点検" GroupName="処理区分" AutoPostBack="true" />
      <asp:RadioButton ID="処理4" runat="server" Text="印刷" GroupName="処理区分" AutoPostBack="true" />
      <asp:RadioButton ID="処理5" runat="server" Text="ＣＳＶ出力" GroupName="処理区分" AutoPostBack="true" />
      <asp:RadioButton ID="被保1" runat="server" Text="全体" GroupName="被保" AutoPostBack="true" />
      <asp:RadioButton ID="被保2" runat="server" Text="一般分" GroupName="被保" AutoPostBack="true" />
      <asp:RadioButton ID="被保3" runat="server" Text="前期高齢者分" GroupName="被保" AutoPostBack="true" />
      <asp:RadioButton ID="被保4" runat="server" Text="70歳以上一般分" GroupName="被保" AutoPostBack="true" />
      <asp:RadioButton ID="被保5" runat="server" Text="70歳以上現役並み所得者分" GroupName="被保" AutoPostBack="true" />
      <asp:RadioButton ID="被保6" runat="server" Text="未就学児分" GroupName="被保" AutoPostBack="true" />
      <asp:TextBox ID="状況1" runat="server" />
      <asp:TextBox ID="状況2" runat="server" />
      <asp:TextBox ID="状況3" runat="server" />
      <asp:TextBox ID="状況4" runat="server" />
      <asp:TextBox ID="矢1" runat="server" />
      <asp:TextBox ID="矢2" runat="server" />
      <asp:TextBox ID="矢3" runat="server" />
      <asp:Button ID="月VZ" runat="server" Text="月VZ" />
      <asp:Button ID="月V" runat="server" Text="月V" />
      <asp:Button ID="月N" runat="server" Text="月N" />
      <asp:Button ID="月U" runat="server" Text="月U" />
      <asp:Button ID="月WZ" runat="server" Text="月WZ" />
      <asp:Button ID="月W" runat="server" Text="月W" />
      <asp:Button ID="月K1Z" runat="server" Text="月K1Z" />
      <asp:Button ID="月K2Z" runat="server" Text="月K2Z" />
      <asp:Button ID="月K1" runat="server" Text="月K1" />
      <asp:Button ID="月K2" runat="server" Text="月K2" />
      <asp:Button ID="月C1" runat="server" Text="月C1" />
      <asp:Button ID="月C2" runat="server" Text="月C2" />
      <asp:Button ID="月C3" runat="server" Text="月C3" />
      <asp:Button ID="月C4" runat="server" Text="月C4" />
      <asp:Button ID="月C5" runat="server" Text="月C5" />
      <asp:Button ID="月C6" runat="server" Text="月C6" />
      <asp:Button ID="月C7" runat="server" Text="月C7" />
      <asp:Button ID="月C8" runat="server" Text="月C8" />
      <asp:Button ID="月FH1" runat="server" Text="月FH1" />
      <asp:Button ID="月FH2" runat="server" Text="月FH2" />
      <asp:Button ID="月FH3" runat="server" Text="月FH3" />
      <asp:Button ID="月FH4" runat="server" Text="月FH4" />
      <asp:Button ID="月FH5" runat="server" Text="月FH5" />
      <asp:Button ID="月FH6" runat="server" Text="月FH6" />
      <asp:Button ID="月FH7" runat="server" Text="月FH7" />
      <asp:Button ID="月FH8" runat="server" Text="月FH8" />
      <asp:Button ID="月FK1" runat="server" Text="月FK1" />
      <asp:Button ID="月FK2" runat="server" Text="月FK2" />
      <asp:Button ID="月FK3" runat="server" Text="月FK3" />
      <asp:Button ID="月FK4" runat="server" Text="月FK4" />
      <asp:Button ID="月FK5" runat="server" Text="月FK5" />
      <asp:Button ID="月FK6" runat="server" Text="月FK6" />
      <asp:Button ID="月FK7" runat="server" Text="月FK7" />
      <asp:Button ID="月FK8" runat="server" Text="月FK8" />
      <asp:Label ID="有無VZ" runat="server" />
      <asp:Label ID="有無V" runat="server" />
      <asp:Label ID="有無N" runat="server" />
      <asp:Label ID="有無U" runat="server" />
      <asp:Label ID="有無WZ" runat="server" />
      <asp:Label ID="有無W" runat="server" />
      <asp:Label ID="有無K1Z" runat="server" />
      <asp:Label ID="有無K2Z" runat="server" />
      <asp:Label ID="有無K1" runat="server" />
      <asp:Label ID="有無K2" runat="server" />
      <asp:Label ID="有無C1" runat="server" />
      <asp:Label ID="有無C2" runat="server" />
      <asp:Label ID="有無C3" runat="server" />
      <asp:Label ID="有無C4" runat="server" />
      <asp:Label ID="有無C5" runat="server" />
      <asp:Label ID="有無C6" runat="server" />
      <asp:Label ID="有無C7" runat="server" />
      <asp:Label ID="有無C8" runat="server" />
      <asp:Label ID="有無FH1" runat="server" />
      <asp:Label ID="有無FH2" runat="server" />
      <asp:Label ID="有無FH3" runat="server" />
      <asp:Label ID="有無FH4" runat="server" />
      <asp:Label ID="有無FH5" runat="server" />
      <asp:Label ID="有無FH6" runat="server" />
      <asp:Label ID="有無FH7" runat="server" />
      <asp:Label ID="有無FH8" runat="server" />
      <asp:Label ID="有無FK1" runat="server" />
      <asp:Label ID="有無FK2" runat="server" />
      <asp:Label ID="有無FK3" runat="server" />
      <asp:Label ID="有無FK4" runat="server" />
      <asp:Label ID="有無FK5" runat="server" />
      <asp:Label ID="有無FK6" runat="server" />
      <asp:Label ID="有無FK7" runat="server" />
      <asp:Label ID="有無FK8" runat="server" />
      <asp:CheckBox ID="SEL_001" runat="server" Text="別表Ｖ表（前年）" AutoPostBack="true" />
      <asp:CheckBox ID="SEL_002" runat="server" Text="別表Ｖ表" AutoPostBack="true" />
      <asp:CheckBox ID="SEL_003" runat="server" Text="別表Ｎ表" AutoPostBack="true" />
      <asp:CheckBox ID="SEL_004" runat="server" Text="別表Ｕ表" AutoPostBack="true" />
      <asp:CheckBox ID="SEL_005" runat="server" Text="入所老人（前年）" AutoPostBack="true" />
      <asp:CheckBox ID="SEL_006" runat="server" Text="入所老人" AutoPostBack="true" />
      <asp:CheckBox ID="SEL_007" runat="server" Text="経理別表一般（前年）" AutoPostBack="true" />
      <asp:CheckBox ID="SEL_008" runat="server" Text="経理別表退職（前年）" AutoPostBack="true" />
      <asp:CheckBox ID="SEL_009" runat="server" Text="経理別表一般" AutoPostBack="true" />
      <asp:CheckBox ID="SEL_010" runat="server" Text="経理別表退職" AutoPostBack="true" />
      <asp:CheckBox ID="SEL_011" runat="server" Text="Ｃ表（１）" AutoPostBack="true" />
      <asp:CheckBox ID="SEL_012" runat="server" Text="Ｃ表（１）" AutoPostBack="true" />
      <asp:CheckBox ID="SEL_013" runat="server" Text="Ｃ表（１）" AutoPostBack="true" />
      <asp:CheckBox ID="SEL_014" runat="server" Text="Ｃ表（１）" AutoPostBack="true" />
      <asp:CheckBox ID="SEL_015" runat="server" Text="Ｃ表（２）" AutoPostBack="true" />
      <asp:CheckBox ID="SEL_016" runat="server" Text="Ｃ表（２）" AutoPostBack="true" />
      <asp:CheckBox ID="SEL_017" runat="server" Text="Ｃ表（２）" AutoPostBack="true" />
      <asp:CheckBox ID="SEL_018" runat="server" Text="Ｃ表（２）" AutoPostBack="true" />
      <asp:CheckBox ID="SEL_019" runat="server" Text="Ｆ表本人（１）" AutoPostBack="true" />
      <asp:CheckBox ID="SEL_020" runat="server" Text="Ｆ表本人（１）" AutoPostBack="true" />
      <asp:CheckBox ID="SEL_021" runat="server" Text="Ｆ表本人（１）" AutoPostBack="true" />
      <asp:CheckBox ID="SEL_022" runat="server" Text="Ｆ表本人（１）" AutoPostBack="true" />
      <asp:CheckBox ID="SEL_023" runat="server" Text="Ｆ表本人（２）" AutoPostBack="true" />
      <asp:CheckBox ID="SEL_024" runat="server" Text="Ｆ表本人（２）" AutoPostBack="true" />
      <asp:CheckBox ID="SEL_025" runat="server" Text="Ｆ表本人（２）" AutoPostBack="true" />
      <asp:CheckBox ID="SEL_026" runat="server" Text="Ｆ表本人（２）" AutoPostBack="true" />
      <asp:CheckBox ID="SEL_027" runat="server" Text="Ｆ表家族（１）" AutoPostBack="true" />
      <asp:CheckBox ID="SEL_028" runat="server" Text="Ｆ表家族（１）" AutoPostBack="true" />
      <asp:CheckBox ID="SEL_029" runat="server" Text="Ｆ表家族（１）" AutoPostBack="true" />
      <asp:CheckBox ID="SEL_030" runat="server" Text="Ｆ表家族（１）" AutoPostBack="true" />
      <asp:CheckBox ID="SEL_031" runat="server" Text="Ｆ表家族（２）" AutoPostBack="true" />
      <asp:CheckBox ID="SEL_032" runat="server" Text="Ｆ表家族（２）" AutoPostBack="true" />
      <asp:CheckBox ID="SEL_033" runat="server" Text="Ｆ表家族（２）" AutoPostBack="true" />
      <asp:CheckBox ID="SEL_034" runat="server" Text="Ｆ表家族（２）" AutoPostBack="true" />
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
