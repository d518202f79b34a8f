<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="DefaultNormal.aspx.vb" Inherits="_Default" %>
<!DOCTYPE html>
<html>
<head><title>Reports</title></head>
<body>
  <form id="form1" runat="server"></form>
</body>
</html>
