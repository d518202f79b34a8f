<%@ Page Language="C#" AutoEventWireup="true" CodeBehind="Default.aspx.cs" Inherits="ArchiveRedirect._Default" %>
<!DOCTYPE html>
<html>
<head><title>Archives</title></head>
<body>
  <form id="form1" runat="server"></form>
</body>
</html>
