<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="quickfind.aspx.vb" Inherits="quickfind" %>
<!DOCTYPE html>
<html>
<head><title>Quick Find</title></head>
<body>
  <form id="form1" runat="server"></form>
</body>
</html>
