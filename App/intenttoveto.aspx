<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="intenttoveto.aspx.vb" Inherits="intenttoveto" %>
<!DOCTYPE html>
<html>
<head runat="server">
  <title>Governor's Intent to Veto</title>
  <link id="stylesheet" runat="server" rel="stylesheet" type="text/css" href="reports_style.css" />
</head>
<body>
  <form id="form1" runat="server">
    <asp:ScriptManager ID="ScriptManager1" runat="server" />
    <h2><asp:Label ID="SessionTitle" runat="server" /></h2>
    <h1><asp:Label ID="ReportTitle" runat="server" /></h1>
    <p><asp:HyperLink ID="HyperLinkVetoIntent" runat="server" NavigateUrl="veto.aspx" Text="List of Vetoed Measures" /></p>
    <asp:Button ID="ExportButton" runat="server" Text="Export to Excel" />
    <asp:Button ID="ExportButtonCSV" runat="server" Text="Export to CSV" />
    <asp:RadioButtonList ID="RadioButtonListChangeCSS" runat="server" AutoPostBack="True" RepeatDirection="Horizontal">
      <asp:ListItem Value="Show" Selected="True">Show</asp:ListItem>
      <asp:ListItem Value="Hide">Hide</asp:ListItem>
    </asp:RadioButtonList>
    <asp:UpdateProgress ID="UpdateProgress1" runat="server" AssociatedUpdatePanelID="UpdatePanel1">
      <ProgressTemplate>Loading...</ProgressTemplate>
    </asp:UpdateProgress>
    <asp:ObjectDataSource ID="Veto" runat="server" TypeName="Webreports" SelectMethod="IntentToVeto" />

    <asp:UpdatePanel ID="UpdatePanel1" runat="server">
      <ContentTemplate>
        <asp:GridView ID="ReportGridView" runat="server" DataSourceID="Veto" DataKeyNames="p_key" AutoGenerateColumns="False">
          <Columns>
            <asp:TemplateField>
              <HeaderTemplate><asp:Label ID="HeaderMeasure" runat="server" Text="Measure, Title, and Description" /></HeaderTemplate>
              <ItemTemplate>
                <asp:Label ID="LabelMeasure" runat="server" CssClass="measure" Text='<%# Eval("type") & Eval("number") %>' />
                <asp:Label ID="LabelMeasureTitle" runat="server" Text='<%# Eval("measure_title") %>' />
                <asp:Label ID="LabelReportTitle" runat="server" Text='<%# Eval("report_title") %>' />
                <asp:Label ID="LabelDescription" runat="server" CssClass="description" Text='<%# Eval("description") %>' />
              </ItemTemplate>
            </asp:TemplateField>
            <asp:TemplateField>
              <HeaderTemplate><asp:Label ID="HeaderStatus" runat="server" Text="Current Status" /></HeaderTemplate>
              <ItemTemplate>
                <asp:Label ID="LabelChamber" runat="server" Text='<%# Eval("status_chamber") %>' />
                <asp:Label ID="LabelStatusDate" runat="server" Text='<%# Eval("status_date", "{0:d}") %>' />
                <asp:Label ID="LabelStatus" runat="server" Text='<%# Eval("status") %>' />
              </ItemTemplate>
            </asp:TemplateField>
            <asp:ButtonField ButtonType="Image" CommandName="pdfLink" ImageUrl="images/pdf.gif" Text="PDF" HeaderText="PDF" />
            <asp:ButtonField ButtonType="Image" CommandName="htmlLink" ImageUrl="images/html.gif" Text="HTML" HeaderText="HTML" />
          </Columns>
        </asp:GridView>
      </ContentTemplate>
    </asp:UpdatePanel>
    <p><asp:Label ID="lblDateTime" runat="server" /></p>
  </form>
</body>
</html>
