<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="RptInterimNotices.aspx.vb" Inherits="RptInterimNotices" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server">
  <title>Interim Hearing Notices</title>
  <link id="stylesheet" runat="server" rel="stylesheet" type="text/css" href="reports_style.css" />
</head>
<body>
  <form id="form1" runat="server">
    <asp:ScriptManager ID="ScriptManager1" runat="server" />
    <h2><asp:Label ID="SessionTitle" runat="server" Text="<%$ AppSettings:SessionTitle %>" /></h2>
    <h1><asp:Label ID="ReportTitle" runat="server" /></h1>
    <asp:Button ID="ExportButton" runat="server" Text="Export to Excel" />
    <asp:UpdateProgress ID="UpdateProgress1" runat="server" AssociatedUpdatePanelID="UpdatePanel1">
      <ProgressTemplate>Loading...</ProgressTemplate>
    </asp:UpdateProgress>
    <asp:SqlDataSource ID="SqlDataSource1" runat="server" ConnectionString="<%$ ConnectionStrings:ReportsConnString %>"
      SelectCommand="SELECT * FROM table_hearingnotice WHERE interim = 1 ORDER BY timedate" />
    <asp:UpdatePanel ID="UpdatePanel1" runat="server">
      <ContentTemplate>
        <asp:GridView ID="ReportGridView" runat="server" DataSourceID="SqlDataSource1" AutoGenerateColumns="False">
          <Columns>
            <asp:TemplateField>
              <HeaderTemplate><asp:Label ID="HeaderDate" runat="server" Text="Date and Time" /></HeaderTemplate>
              <ItemTemplate><asp:Label ID="LabelDate" runat="server" Text='<%# Eval("timedate", "{0:g}") %>' /></ItemTemplate>
            </asp:TemplateField>
            <asp:TemplateField>
              <HeaderTemplate><asp:Label ID="HeaderRoom" runat="server" Text="Room" /></HeaderTemplate>
              <ItemTemplate><asp:Label ID="LabelRoom" runat="server" Text='<%# Eval("room") %>' /></ItemTemplate>
            </asp:TemplateField>
            <asp:TemplateField>
              <HeaderTemplate><asp:Label ID="HeaderCommittees" runat="server" Text="Committees" /></HeaderTemplate>
              <ItemTemplate><asp:Label ID="LabelCommittees" runat="server" Text='<%# Eval("committees") %>' /></ItemTemplate>
            </asp:TemplateField>
            <asp:TemplateField HeaderText="Notice">
              <ItemTemplate><a href='<%# System.Web.Configuration.WebConfigurationManager.AppSettings("WebsiteLink") & System.Web.Configuration.WebConfigurationManager.AppSettings("SessionLink") & "hearingnotices/" & GetPDFname(Eval("filename")) %>'><%# GetPDFname(Eval("filename")) %></a></ItemTemplate>
            </asp:TemplateField>
          </Columns>
        </asp:GridView>
      </ContentTemplate>
    </asp:UpdatePanel>
    <p><asp:Label ID="lblDateTime" runat="server" /></p>
  </form>
</body>
</html>
