<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="InvoiceEdit.aspx.vb" Inherits="DalmeNex.InvoiceEdit" %>
<%@ Register Assembly="AjaxControlToolkit" Namespace="AjaxControlToolkit" TagPrefix="ajaxToolkit" %>
<%@ Register Src="~/FormTagA.ascx" TagName="FormTagA" TagPrefix="uc" %>
<%@ Register Src="~/FormTagB.ascx" TagName="FormTagB" TagPrefix="uc" %>
<%@ Register Src="~/FormTagC.ascx" TagName="FormTagC" TagPrefix="uc" %>
<%@ Register Src="~/FormTagD.ascx" TagName="FormTagD" TagPrefix="uc" %>
<%@ Register Src="~/HeaderTag.ascx" TagName="HeaderTag" TagPrefix="uc" %>
<%@ Register Src="~/LeftMenu.ascx" TagName="LeftMenu" TagPrefix="uc" %>
<%@ Register Src="~/MenuTag.ascx" TagName="MenuTag" TagPrefix="uc" %>
<%@ Register Src="~/NavigationTag.ascx" TagName="NavigationTag" TagPrefix="uc" %>
<%@ Register Src="~/StartTags.ascx" TagName="StartTags" TagPrefix="uc" %>
<!DOCTYPE html>
<html>
<head id="hd" runat="server"><title>Invoice Edit</title><link href="Styles/site.css" rel="stylesheet" type="text/css" /><script src="Scripts/site.js" type="text/javascript"></script></head>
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
<asp:UpdatePanel ID="upAdd" runat="server" UpdateMode="Always"><ContentTemplate>
<asp:UpdatePanel ID="upAddIn" runat="server" UpdateMode="Always"><ContentTemplate>
<uc:FormTagA ID="tagFormA" runat="server" />
<br /><span class="caption">Invoice No</span> <asp:TextBox ID="txtInvoiceNo" runat="server" />
<asp:RequiredFieldValidator ID="rfvInvoiceNo" runat="server" ControlToValidate="txtInvoiceNo" ErrorMessage="*" Display="Dynamic" />
<asp:CompareValidator ID="CvInvoiceNo" runat="server" ControlToValidate="txtInvoiceNo" ErrorMessage="*" Display="Dynamic" Operator="DataTypeCheck" Type="String" />
<br /><span class="caption">PONumber</span> <asp:TextBox ID="txtPONumber" runat="server" />
<br /><span class="caption">Invoice Date</span> <asp:TextBox ID="txtInvoiceDate" runat="server" />
<ajaxToolkit:CalendarExtender ID="CalendarExtender_InvoiceDate" runat="server" TargetControlID="txtInvoiceDate" />
<asp:CompareValidator ID="cv_InvoiceDate" runat="server" ControlToValidate="txtInvoiceDate" ErrorMessage="*" Display="Dynamic" Operator="DataTypeCheck" Type="Date" />
<asp:RequiredFieldValidator ID="rfvInvoiceDate" runat="server" ControlToValidate="txtInvoiceDate" ErrorMessage="*" Display="Dynamic" />
<br /><span class="caption">Client Name</span> <asp:DropDownList ID="ddClientName" runat="server" AutoPostBack="True" OnSelectedIndexChanged="ddClientName_SelectedIndexChanged" />
<asp:RequiredFieldValidator ID="rfvClientName" runat="server" ControlToValidate="ddClientName" ErrorMessage="*" Display="Dynamic" />
<br /><span class="caption">Project Name</span> <asp:DropDownList ID="ddProjectName" runat="server" AutoPostBack="True" OnSelectedIndexChanged="ddProjectName_SelectedIndexChanged" />
<br /><span class="caption">Parent Task</span> <asp:DropDownList ID="ddParentTask" runat="server" />
<br /><span class="caption">Currency</span> <asp:DropDownList ID="ddCurrency" runat="server" />
<br /><span class="caption">Billable</span> <asp:DropDownList ID="ddBillable" runat="server" />
<br /><span class="caption">Tax1</span> <asp:DropDownList ID="ddTax1" runat="server" />
<br /><span class="caption">Tax2</span> <asp:DropDownList ID="ddTax2" runat="server" />
<br /><span class="caption">Billing Cycle Start Date</span> <asp:TextBox ID="txtBillingCycleStartDate" runat="server" />
<ajaxToolkit:CalendarExtender ID="CalendarExtender1_BillingCycleStartDate" runat="server" TargetControlID="txtBillingCycleStartDate" />
<asp:CompareValidator ID="Comparevalidator1_BillingCycleStartDate" runat="server" ControlToValidate="txtBillingCycleStartDate" ErrorMessage="*" Display="Dynamic" Operator="DataTypeCheck" Type="Date" />
<br /><span class="caption">Billing Cycle End Date</span> <asp:TextBox ID="txtBillingCycleEndDate" runat="server" />
<ajaxToolkit:CalendarExtender ID="CalendarExtender1_BillingCycleEndDate" runat="server" TargetControlID="txtBillingCycleEndDate" />
<asp:CompareValidator ID="Comparevalidator1_BillingCycleEndDate" runat="server" ControlToValidate="txtBillingCycleEndDate" ErrorMessage="*" Display="Dynamic" Operator="DataTypeCheck" Type="Date" />
<asp:CompareValidator ID="cvToDate" runat="server" ControlToValidate="txtBillingCycleEndDate" ControlToCompare="txtBillingCycleStartDate" Operator="GreaterThanEqual" Type="Date" ErrorMessage="End date must not be before start date" Display="Dynamic" />
<br /><span class="caption">Invoice Description</span> <asp:TextBox ID="txtInvoiceDescription" runat="server" />
<asp:Button ID="btnPopulate" runat="server" OnClick="btnPopulate_Click" Text="Populate" />
<uc:FormTagB ID="tagFormB" runat="server" />
</ContentTemplate></asp:UpdatePanel>
</ContentTemplate></asp:UpdatePanel>
<uc:FormTagC ID="tagFormC" runat="server" />
<asp:UpdatePanel ID="upGrid" runat="server" UpdateMode="Always"><ContentTemplate>
<asp:GridView ID="grdTimeSheetBillingList" runat="server" CssClass="grid" AutoGenerateColumns="False" DataKeyNames="InvoiceTimesheetId">
  <Columns>
    <asp:TemplateField HeaderText="Project"><ItemTemplate><asp:DropDownList ID="ddGridProjectName" runat="server" AutoPostBack="True" OnSelectedIndexChanged="ddGridProjectName_SelectedIndexChanged" /></ItemTemplate></asp:TemplateField>
    <asp:TemplateField HeaderText="Task"><ItemTemplate><asp:DropDownList ID="ddGridTaskName" runat="server" AutoPostBack="True" OnSelectedIndexChanged="ddGridTaskName_SelectedIndexChanged" /></ItemTemplate></asp:TemplateField>
    <asp:TemplateField HeaderText="Rate Type"><ItemTemplate><asp:DropDownList ID="ddGridRateType" runat="server" AutoPostBack="True" OnSelectedIndexChanged="ddGridRateType_SelectedIndexChanged"><asp:ListItem Value="BillingRate" Text="Billing Rate" /></asp:DropDownList></ItemTemplate></asp:TemplateField>
    <asp:TemplateField HeaderText="Description"><ItemTemplate><asp:TextBox ID="txtGridDescription" runat="server" /></ItemTemplate></asp:TemplateField>
    <asp:TemplateField HeaderText="Actual Billing Rate"><ItemTemplate><asp:TextBox ID="txtGridActualBillingRate" runat="server" ReadOnly="True" /></ItemTemplate></asp:TemplateField>
    <asp:TemplateField HeaderText="Billing Rate"><ItemTemplate><asp:TextBox ID="txtGridBillingRate" runat="server" AutoPostBack="True" OnTextChanged="txtGridBillingRate_TextChanged" /></ItemTemplate></asp:TemplateField>
    <asp:TemplateField HeaderText="Actual Hours"><ItemTemplate><asp:TextBox ID="txtGridActualHours" runat="server" ReadOnly="True" /></ItemTemplate></asp:TemplateField>
    <asp:TemplateField HeaderText="Bill Hours"><ItemTemplate><asp:TextBox ID="txtGridBillingHours" runat="server" AutoPostBack="True" OnTextChanged="txtGridBillingHours_TextChanged" /></ItemTemplate></asp:TemplateField>
    <asp:TemplateField HeaderText="Tax 1"><ItemTemplate><asp:DropDownList ID="ddGridTax1" runat="server" AutoPostBack="True" OnSelectedIndexChanged="ddGridTax1_SelectedIndexChanged" /></ItemTemplate></asp:TemplateField>
    <asp:TemplateField HeaderText="Tax 2"><ItemTemplate><asp:DropDownList ID="ddGridTax2" runat="server" AutoPostBack="True" OnSelectedIndexChanged="ddGridTax2_SelectedIndexChanged" /></ItemTemplate></asp:TemplateField>
    <asp:TemplateField HeaderText="Total Amount"><ItemTemplate><asp:TextBox ID="txtGridTotalAmount" runat="server" ReadOnly="True" /></ItemTemplate></asp:TemplateField>
  </Columns>
</asp:GridView>
</ContentTemplate></asp:UpdatePanel>
<asp:UpdatePanel ID="DownGrid" runat="server" UpdateMode="Always"><ContentTemplate>
<asp:GridView ID="grdExpenseBillingList" runat="server" CssClass="grid" AutoGenerateColumns="False" DataKeyNames="InvoiceExpenseBillingId">
  <Columns>
    <asp:TemplateField HeaderText="Project"><ItemTemplate><asp:DropDownList ID="ddGridExpenseProjectName" runat="server" AutoPostBack="True" OnSelectedIndexChanged="ddGridExpenseProjectName_SelectedIndexChanged" /></ItemTemplate></asp:TemplateField>
    <asp:TemplateField HeaderText="Expense"><ItemTemplate><asp:DropDownList ID="ddGridExpenseName" runat="server" /></ItemTemplate></asp:TemplateField>
    <asp:TemplateField HeaderText="Expense Type"><ItemTemplate><asp:DropDownList ID="ddGridExpenseType" runat="server" /></ItemTemplate></asp:TemplateField>
    <asp:TemplateField HeaderText="Description"><ItemTemplate><asp:TextBox ID="txtGridDescription" runat="server" /></ItemTemplate></asp:TemplateField>
    <asp:TemplateField HeaderText="Actual Amount"><ItemTemplate><asp:TextBox ID="txtGridActualAmount" runat="server" ReadOnly="True" /></ItemTemplate></asp:TemplateField>
    <asp:TemplateField HeaderText="Tax 1"><ItemTemplate><asp:DropDownList ID="ddGridTax1" runat="server" AutoPostBack="True" OnSelectedIndexChanged="ddGridTax1_SelectedIndexChanged1" /></ItemTemplate></asp:TemplateField>
    <asp:TemplateField HeaderText="Tax 2"><ItemTemplate><asp:DropDownList ID="ddGridTax2" runat="server" AutoPostBack="True" OnSelectedIndexChanged="ddGridTax2_SelectedIndexChanged1" /></ItemTemplate></asp:TemplateField>
    <asp:TemplateField HeaderText="Billed Amount"><ItemTemplate><asp:TextBox ID="txtGridBilledAmount" runat="server" AutoPostBack="True" OnTextChanged="txtGridBilledAmount_TextChanged" /></ItemTemplate></asp:TemplateField>
  </Columns>
</asp:GridView>
<br /><span class="caption">Sub Total</span> <asp:TextBox ID="txtOutOfGridSubTotal" runat="server" />
<br /><span class="caption">Tax 1</span> <asp:TextBox ID="txtOutOfGridTax1" runat="server" />
<br /><span class="caption">Tax 2</span> <asp:TextBox ID="txtOutOfGridTax2" runat="server" />
<br /><span class="caption">Grand Total</span> <asp:TextBox ID="txtOutOfGrid3GrandTotal" runat="server" />
</ContentTemplate></asp:UpdatePanel>
<uc:FormTagD ID="FormTagD" runat="server" />
<asp:Button ID="btnSave" runat="server" OnClick="btnSave_Click" Text="Save" />
</div>
</div>
</form>
</body>
</html>
