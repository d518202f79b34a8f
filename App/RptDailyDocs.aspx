<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="RptDailyDocs.aspx.vb" Inherits="RptDailyDocs" %>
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
    <h3><asp:Label ID="Labeldate" runat="server" /></h3>
    <asp:Button ID="ExportButton" runat="server" Text="Export to Excel" />
    <asp:Button ID="ExportButtonCSV" runat="server" Text="Export to CSV" />
    <asp:UpdateProgress ID="UpdateProgress1" runat="server" AssociatedUpdatePanelID="UpdatePanel1">
      <ProgressTemplate>Loading...</ProgressTemplate>
    </asp:UpdateProgress>
    <asp:SqlDataSource ID="SqlDataSource1" runat="server" ConnectionString="<%$ ConnectionStrings:ReportsConnString %>"
      SelectCommand="SELECT * FROM table_DailyDocuments WHERE datediff(day, doc_date, @date) = 0 AND ((category = 'Bills' AND @bills = 'True') OR (category = 'Resolutions' AND @resos = 'True') OR (category = 'Other' AND @other = 'True')) ORDER BY doc_date">
      <SelectParameters>
        <asp:QueryStringParameter Name="date" QueryStringField="date" />
        <asp:QueryStringParameter Name="bills" QueryStringField="bills" />
        <asp:QueryStringParameter Name="resos" QueryStringField="resos" />
        <asp:QueryStringParameter Name="other" QueryStringField="other" />
      </SelectParameters>
    </asp:SqlDataSource>
    <asp:UpdatePanel ID="UpdatePanel1" runat="server">
      <ContentTemplate>
        <asp:GridView ID="ReportGridView" runat="server" DataSourceID="SqlDataSource1" DataKeyNames="dailydocs_key" AutoGenerateColumns="False">
          <Columns>
            <asp:TemplateField>
              <HeaderTemplate><asp:Label ID="HeaderCategory" runat="server" Text="Category" /></HeaderTemplate>
              <ItemTemplate><asp:Label ID="LabelCategory" runat="server" Text='<%# Eval("category") %>' /></ItemTemplate>
            </asp:TemplateField>
            <asp:TemplateField>
              <HeaderTemplate><asp:Label ID="HeaderMeasure" runat="server" Text="Measure" /></HeaderTemplate>
              <ItemTemplate>
                <asp:LinkButton ID="LinkButtonMeasure" runat="server" CommandName="MeasureHtml" Text='<%# Eval("measure") %>' />
                <asp:ImageButton ID="ImageButtonPdf" runat="server" CommandName="MeasurePDF" ImageUrl="images/pdf.gif" AlternateText="PDF" />
              </ItemTemplate>
            </asp:TemplateField>
            <asp:TemplateField>
              <HeaderTemplate><asp:Label ID="HeaderTitle" runat="server" Text="Title" /></HeaderTemplate>
              <ItemTemplate><asp:Label ID="LabelTitle" runat="server" Text='<%# Eval("doc_title") %>' /></ItemTemplate>
            </asp:TemplateField>
            <asp:TemplateField>
              <HeaderTemplate><asp:Label ID="HeaderCommRpt" runat="server" Text="Committee Report" /></HeaderTemplate>
              <ItemTemplate>
                <asp:LinkButton ID="LinkButtonCommRptHtml" runat="server" CommandName="CommRptHtml" Text='<%# Eval("commrpt_num") %>' />
                <asp:ImageButton ID="LinkButtonCommRptPdf" runat="server" CommandName="CommRptPDF" ImageUrl="images/pdf.gif" AlternateText="PDF" />
              </ItemTemplate>
            </asp:TemplateField>
          </Columns>
        </asp:GridView>
      </ContentTemplate>
    </asp:UpdatePanel>
    <p><asp:Label ID="lblDateTime" runat="server" /></p>
  </form>
</body>
</html>
