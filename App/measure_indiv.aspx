<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="measure_indiv.aspx.vb" Inherits="Reports_measure_indiv" %>
<!DOCTYPE html>
<html>
<head>
  <title>Measure Status</title>
  <link rel="stylesheet" type="text/css" href="reports_style.css" />
</head>
<body>
  <form id="form1" runat="server">
    <asp:ScriptManager ID="ScriptManager1" runat="server" />
    <h2><asp:Label ID="SessionTitle" runat="server" /></h2>
    <h1><asp:LinkButton ID="LinkButtonMeasure" runat="server" /></h1>
    <p>
      <asp:LinkButton ID="LinkButtonMeasurePrev" runat="server" Text="Previous Versions" /> |
      <asp:LinkButton ID="LinkButtonHearings" runat="server" Text="Hearing Notices" /> |
      <asp:LinkButton ID="LinkButtonCommrpts" runat="server" Text="Committee Reports" /> |
      <asp:LinkButton ID="LinkButtonTestimony" runat="server" Text="Testimony" /> |
      <asp:HyperLink ID="HyperLinkMedia" runat="server" Text="Video" /> |
      <asp:Image ID="ImagePDF" runat="server" ImageUrl="images/pdf.gif" AlternateText="PDF" />
      <asp:LinkButton ID="LinkButtonPDF" runat="server" Text="PDF" /> |
      <asp:Image ID="ImageRSS" runat="server" ImageUrl="images/rss.gif" AlternateText="RSS" />
      <asp:LinkButton ID="LinkButtonRSS" runat="server" Text="RSS Feed" />
    </p>
    <asp:ObjectDataSource ID="GetBillInfo" runat="server" TypeName="Webreports" SelectMethod="GetBillInfo">
      <SelectParameters>
        <asp:QueryStringParameter Name="BillType" QueryStringField="billtype" Type="String" />
        <asp:QueryStringParameter Name="BillNumber" QueryStringField="billnumber" Type="Int32" />
      </SelectParameters>
    </asp:ObjectDataSource>
    <asp:ObjectDataSource ID="GetIntroducer" runat="server" TypeName="Webreports" SelectMethod="getIntroducer">
      <SelectParameters>
        <asp:QueryStringParameter Name="BillType" QueryStringField="billtype" Type="String" />
        <asp:QueryStringParameter Name="BillNumber" QueryStringField="billnumber" Type="Int32" />
      </SelectParameters>
    </asp:ObjectDataSource>
    <asp:ObjectDataSource ID="GetBillStatus" runat="server" TypeName="Webreports" SelectMethod="GetBillStatus">
      <SelectParameters>
        <asp:QueryStringParameter Name="BillType" QueryStringField="billtype" Type="String" />
        <asp:QueryStringParameter Name="BillNumber" QueryStringField="billnumber" Type="Int32" />
      </SelectParameters>
    </asp:ObjectDataSource>
    <asp:ListView ID="ListView1" runat="server" DataSourceID="GetBillInfo">
      <LayoutTemplate><asp:PlaceHolder ID="itemPlaceholder" runat="server" /></LayoutTemplate>
      <ItemTemplate>
        <table>
          <tr><th>Measure Title:</th><td><%# Eval("measure_title") %></td></tr>
          <tr><th>Report Title:</th><td><%# Eval("report_title") %></td></tr>
          <tr><th>Description:</th><td><%# Eval("description") %></td></tr>
          <tr><th>Qualifiers:</th><td><%# Eval("qualifier_string") %></td></tr>
          <tr><th>Package:</th><td><%# Eval("package_acro") %></td></tr>
          <tr><th>Current Status:</th><td><%# Eval("status_chamber") %> <%# Eval("status_date", "{0:d}") %> <%# Eval("status") %></td></tr>
        </table>
      </ItemTemplate>
    </asp:ListView>
    <asp:ListView ID="ListView2" runat="server" DataSourceID="GetIntroducer">
      <LayoutTemplate><asp:PlaceHolder ID="itemPlaceholder" runat="server" /></LayoutTemplate>
      <ItemTemplate>
        <p>Introducer(s): <%# Eval("introString") %></p>
      </ItemTemplate>
    </asp:ListView>
    <asp:UpdatePanel ID="UpdatePanel1" runat="server">
      <ContentTemplate>
        <asp:GridView ID="GridView1" runat="server" DataSourceID="GetBillStatus" AutoGenerateColumns="False">
          <Columns>
            <asp:BoundField DataField="chamber" HeaderText="Chamber" />
            <asp:BoundField DataField="status_date" HeaderText="Date" DataFormatString="{0:d}" />
            <asp:BoundField DataField="status" HeaderText="Status" />
          </Columns>
        </asp:GridView>
      </ContentTemplate>
    </asp:UpdatePanel>
    <p><asp:Label ID="ReportTitleFooter" runat="server" /></p>
    <p><asp:Label ID="lblDateTime" runat="server" /></p>
  </form>
</body>
</html>
