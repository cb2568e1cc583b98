<%@ Page Language="C#" AutoEventWireup="false" Inherits="KLKYO.KLMENU" %>
<!DOCTYPE html>
<!-- Stand-in for the menu of KLKYO: a link back to the stand-in sign-in page. -->
<html>
<head><meta charset="utf-8" /><title>KLMENU (stand-in)</title></head>
<body>
<p><a href="login.aspx">login</a></p>
</body>
</html>
