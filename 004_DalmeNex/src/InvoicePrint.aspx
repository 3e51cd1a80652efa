<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="InvoicePrint.aspx.vb" Inherits="DalmeNex.InvoicePrint" %>
<%@ Register Assembly="AjaxControlToolkit" Namespace="AjaxControlToolkit" TagPrefix="ajaxToolkit" %>
<%@ Register Src="~/HeaderTag.ascx" TagName="HeaderTag" TagPrefix="uc" %>
<%@ Register Src="~/LeftMenu.ascx" TagName="LeftMenu" TagPrefix="uc" %>
<%@ Register Src="~/MenuTag.ascx" TagName="MenuTag" TagPrefix="uc" %>
<%@ Register Src="~/NavigationTag.ascx" TagName="NavigationTag" TagPrefix="uc" %>
<%@ Register Src="~/StartTags.ascx" TagName="StartTags" TagPrefix="uc" %>
<!DOCTYPE html>
<html>
<head id="hd" runat="server"><title>Invoice Print</title><link href="Styles/site.css" rel="stylesheet" type="text/css" /><script src="Scripts/site.js" type="text/javascript"></script></head>
<body>
<form id="frm" runat="server">
<ajaxToolkit:ToolkitScriptManager ID="ToolkitScriptManager1" runat="server" />
<asp:Panel ID="panelUpdateProgress" runat="server"></asp:Panel>
<asp:UpdateProgress ID="UpdateProg1" runat="server"><ProgressTemplate></ProgressTemplate></asp:UpdateProgress>
<ajaxToolkit:ModalPopupExtender ID="ModalProgress" runat="server" TargetControlID="panelUpdateProgress" PopupControlID="panelUpdateProgress" />
<uc:StartTags ID="tagStartTags" runat="server" />
<uc:MenuTag ID="tagMenu" runat="server" />
<div class="page">
<uc:LeftMenu ID="tagLeftMenu1" runat="server" />
<div class="content">
<uc:HeaderTag ID="tagHeader" runat="server" />
<uc:NavigationTag ID="tagNavigation" runat="server" />
<asp:Image ID="imgLogo" runat="server" />
<asp:Image ID="img" runat="server" />
<asp:Label ID="lblCompanyName" runat="server" Text="Company Name" />
<asp:Label ID="lblAddress" runat="server" Text="Address" />
<asp:Label ID="lblState" runat="server" Text="State" />
<asp:Label ID="lblCity" runat="server" Text="City" />
<asp:Label ID="lblZipCode" runat="server" Text="Zip Code" />
<asp:Label ID="lblPhoneNumber" runat="server" Text="Phone Number" />
<asp:Label ID="lblFaxNumber" runat="server" Text="Fax Number" />
<asp:Label ID="lblStartDate" runat="server" Text="Start Date" />
<asp:Label ID="lblEndDate" runat="server" Text="End Date" />
<asp:Label ID="lblInvoiceDate" runat="server" Text="Invoice Date" />
<asp:Label ID="lblInvoice" runat="server" Text="Invoice" />
<asp:Label ID="lblPONumber" runat="server" Text="PONumber" />
<asp:Label ID="lblTimesheet" runat="server" Text="Timesheet" />
<asp:GridView ID="grdTimeSheetBillingList" runat="server" CssClass="grid" AutoGenerateColumns="False">
  <Columns>
    <asp:BoundField DataField="ProjectName" HeaderText="Project" />
    <asp:BoundField DataField="TaskName" HeaderText="Task" />
    <asp:BoundField DataField="ActualBillingRate" HeaderText="Actual Rate" />
    <asp:BoundField DataField="BillingRate" HeaderText="Billing Rate" />
    <asp:BoundField DataField="ActualHours" HeaderText="Actual Hours" />
    <asp:BoundField DataField="BillHours" HeaderText="Bill Hours" />
    <asp:BoundField DataField="Description" HeaderText="Description" />
    <asp:BoundField DataField="TaxCode1" HeaderText="Tax 1" />
    <asp:BoundField DataField="TaxCode2" HeaderText="Tax 2" />
    <asp:BoundField DataField="TotalAmount" HeaderText="Total Amount" />
  </Columns>
</asp:GridView>
<asp:Label ID="lblexpense" runat="server" Text="Expense" />
<asp:GridView ID="grdExpenseBillingList" runat="server" CssClass="grid" AutoGenerateColumns="False">
  <Columns>
    <asp:BoundField DataField="ProjectName" HeaderText="Project" />
    <asp:BoundField DataField="ExpenseName" HeaderText="Expense" />
    <asp:BoundField DataField="ExpenseType" HeaderText="Expense Type" />
    <asp:BoundField DataField="Description" HeaderText="Description" />
    <asp:BoundField DataField="ActualAmount" HeaderText="Actual Amount" />
    <asp:BoundField DataField="TaxCode1" HeaderText="Tax 1" />
    <asp:BoundField DataField="TaxCode2" HeaderText="Tax 2" />
    <asp:BoundField DataField="BillableAmount" HeaderText="Billed Amount" />
  </Columns>
</asp:GridView>
<br /><span class="caption">Sub Total</span> <asp:TextBox ID="txtOutOfGridSubTotal" runat="server" />
<br /><span class="caption">Tax 1</span> <asp:TextBox ID="txtOutOfGridTax1" runat="server" />
<br /><span class="caption">Tax 2</span> <asp:TextBox ID="txtOutOfGridTax2" runat="server" />
<br /><span class="caption">Grand Total</span> <asp:TextBox ID="txtOutOfGrid3GrandTotal" runat="server" />
<asp:Image ID="imgSig" runat="server" />
<asp:Button ID="btnPrint" runat="server" Text="Print" />
<asp:Button ID="btnback" runat="server" OnClick="btnback_Click" Text="Back" />
</div>
</div>
</form>
</body>
</html>
