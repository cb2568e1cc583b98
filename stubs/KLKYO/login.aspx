<%@ Page Language="C#" AutoEventWireup="false" Inherits="KLKYO.login" %>
<!DOCTYPE html>
<!-- Stand-in for the sign-in page of KLKYO: writes the cookie klparam and opens /KLTAN13/TMENU.aspx. -->
<html>
<head><meta charset="utf-8" /><title>login (stand-in)</title></head>
<body>
<form id="form1" runat="server">
  <p><asp:Label ID="mode" runat="server" /></p>
  <p>userid <asp:TextBox ID="userid" runat="server" Text="user01" /></p>
  <p>tcd <asp:TextBox ID="tcd" runat="server" Text="13" /></p>
  <p>hcd <asp:TextBox ID="hcd" runat="server" Text="1" /></p>
  <p>month (yyyy/MM/dd) <asp:TextBox ID="tuki" runat="server" Text="2024/04/01" /></p>
  <p>nendo <asp:TextBox ID="nendo" runat="server" Text="2023/01/01" /></p>
  <p>div <asp:TextBox ID="div" runat="server" Text="0" /></p>
  <p>ken <asp:TextBox ID="ken" runat="server" Text="0" /></p>
  <p>gap <asp:TextBox ID="gap" runat="server" Text="0" /></p>
  <p>dbno <asp:TextBox ID="dbno" runat="server" Text="1" /></p>
  <asp:Button ID="signin" runat="server" Text="sign in" />
</form>
</body>
</html>
