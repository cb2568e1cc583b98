<%@ Page Language="C#" AutoEventWireup="false" Inherits="KLTAN13.About" %>
<!DOCTYPE html>
<html>
<head runat="server">
  <meta charset="utf-8" />
  <title>About</title>
</head>
<body>
</body>
</html>
