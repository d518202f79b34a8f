<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="DailyDocsInput.aspx.vb" Inherits="DailyDocsInput" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server">
  <title>Daily Documents</title>
  <link id="stylesheet" runat="server" rel="stylesheet" type="text/css" href="reports_style.css" />
</head>
<body>
  <form id="form1" runat="server">
    <asp:ScriptManager ID="ScriptManager1" runat="server" />
    <h2><asp:Label ID="SessionTitle" runat="server" /></h2>
    <h1><asp:Label ID="ReportTitle" runat="server" /></h1>
    <p>
      <asp:Label ID="Label1" runat="server" Text="Date (m/d/yyyy):" AssociatedControlID="TextBoxDate" />
      <asp:TextBox ID="TextBoxDate" runat="server" />
      <asp:RegularExpressionValidator ID="RegularExpressionValidator1" runat="server" ControlToValidate="TextBoxDate"
        ValidationExpression="^\d{1,2}/\d{1,2}/\d{4}$" ErrorMessage="Enter the date as m/d/yyyy, e.g. 1/20/2027." Display="Dynamic" />
    </p>
    <p>
      <asp:CheckBox ID="CheckBoxBills" runat="server" Text="Bills" Checked="True" />
      <asp:CheckBox ID="CheckBoxResos" runat="server" Text="Resolutions" Checked="True" />
      <asp:CheckBox ID="CheckBoxOther" runat="server" Text="Other" Checked="True" />
    </p>
    <asp:Button ID="ButtonSubmit" runat="server" Text="Submit" />
  </form>
</body>
</html>
