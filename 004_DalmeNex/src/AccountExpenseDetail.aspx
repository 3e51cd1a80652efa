<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="AccountExpenseDetail.aspx.vb" Inherits="DalmeNex.AccountExpenseDetail" %>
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
<head id="hd" runat="server"><title>Account Expense Detail</title><link href="Styles/site.css" rel="stylesheet" type="text/css" /><script src="Scripts/site.js" type="text/javascript"></script></head>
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
<asp:UpdatePanel ID="UpdatePanel1" runat="server" UpdateMode="Always"><ContentTemplate>
<uc:FormTagA ID="FormTagA1" runat="server" />
<br /><span class="caption">Employee</span>
<asp:DropDownList ID="ddEmployee" runat="server" />
<asp:RequiredFieldValidator ID="rfvEmployee" runat="server" ValidationGroup="Sheet" ControlToValidate="ddEmployee" ErrorMessage="*" Display="Dynamic" />
<br /><span class="caption">Description Expense</span>
<asp:TextBox ID="txtDescriptionExpense" runat="server" />
<asp:RequiredFieldValidator ID="Requiredfieldvalidator1" runat="server" ValidationGroup="Sheet" ControlToValidate="txtDescriptionExpense" ErrorMessage="*" Display="Dynamic" />
<br /><span class="caption">Expense Date</span>
<asp:TextBox ID="txtExpenseDate" runat="server" />
<ajaxToolkit:CalendarExtender ID="CalendarExtender_ExpenseDate" runat="server" TargetControlID="txtExpenseDate" />
<asp:RequiredFieldValidator ID="rfvExpenseDate" runat="server" ValidationGroup="Sheet" ControlToValidate="txtExpenseDate" ErrorMessage="*" Display="Dynamic" />
<asp:CompareValidator ID="cvExpenseDate" runat="server" ValidationGroup="Sheet" ControlToValidate="txtExpenseDate" ErrorMessage="*" Display="Dynamic" Operator="DataTypeCheck" Type="Date" />
<br /><span class="caption">Reimbursement Currency</span>
<asp:DropDownList ID="ddReimbursementCurrency" runat="server" AutoPostBack="True" OnSelectedIndexChanged="ddReimbursementCurrency_SelectedIndexChanged" />
<br /><span class="caption">Total Reimbursement</span>
<asp:TextBox ID="txtTotalReimbursement" runat="server" />
<asp:CompareValidator ID="CvTotalReimbursement" runat="server" ValidationGroup="Sheet" ControlToValidate="txtTotalReimbursement" ErrorMessage="*" Display="Dynamic" Operator="DataTypeCheck" Type="Double" />
<br /><span class="caption">Expense Sheet Status</span>
<asp:DropDownList ID="ddExpenseSheetStatus" runat="server" />
<asp:Button ID="btnUpdateExpense" runat="server" ValidationGroup="Sheet" Text="Update Expense" />
<asp:Button ID="btnDeleteExpense" runat="server" Text="Delete Expense" CausesValidation="False" />
<asp:Label ID="labupdate" runat="server" Text="Record updated" Visible="False" ForeColor="Red" />
<uc:FormTagB ID="FormTagB1" runat="server" />
</ContentTemplate></asp:UpdatePanel>
<asp:UpdatePanel ID="upAdd" runat="server" UpdateMode="Always"><ContentTemplate>
<asp:UpdatePanel ID="upAddIn" runat="server" UpdateMode="Always"><ContentTemplate>
<uc:FormTagA ID="tagFormA" runat="server" />
<br /><span class="caption">ID</span>
<asp:TextBox ID="txtID" runat="server" />
<asp:RequiredFieldValidator ID="rfvID" runat="server" ControlToValidate="txtID" ErrorMessage="*" Display="Dynamic" />
<asp:CompareValidator ID="CvID" runat="server" ControlToValidate="txtID" ErrorMessage="*" Display="Dynamic" Operator="DataTypeCheck" Type="String" />
<asp:Label ID="LabID" runat="server" Text="ID already exists" Visible="False" ForeColor="Red" />
<br /><span class="caption">Client</span>
<asp:DropDownList ID="ddClient" runat="server" AutoPostBack="True" />
<br /><span class="caption">Project</span>
<asp:DropDownList ID="ddProject" runat="server" AutoPostBack="True" />
<asp:RequiredFieldValidator ID="rfvProject" runat="server" ControlToValidate="ddProject" ErrorMessage="*" Display="Dynamic" />
<br /><span class="caption">Task</span>
<asp:DropDownList ID="ddTask" runat="server" />
<br /><span class="caption">Expense</span>
<asp:DropDownList ID="ddExpense" runat="server" AutoPostBack="True" />
<asp:RequiredFieldValidator ID="rfvExpense" runat="server" ControlToValidate="ddExpense" ErrorMessage="*" Display="Dynamic" />
<br /><span class="caption">Description</span>
<asp:TextBox ID="txtDescription" runat="server" />
<asp:RequiredFieldValidator ID="rfvDescription" runat="server" ControlToValidate="txtDescription" ErrorMessage="*" Display="Dynamic" />
<br /><span class="caption">Expense Entry Date</span>
<asp:TextBox ID="txtExpenseEntryDate" runat="server" />
<ajaxToolkit:CalendarExtender ID="CalendarExtender_ExpenseEntryDate" runat="server" TargetControlID="txtExpenseEntryDate" />
<asp:CompareValidator ID="cvExpenseEntryDate" runat="server" ControlToValidate="txtExpenseEntryDate" ErrorMessage="*" Display="Dynamic" Operator="DataTypeCheck" Type="Date" />
<br /><span class="caption">Reimburse</span>
<asp:CheckBox ID="chkReimburse" runat="server" />
<br /><span class="caption">Payment Method</span>
<asp:DropDownList ID="ddPaymentMethod" runat="server" />
<br /><span class="caption">Currency</span>
<asp:DropDownList ID="ddCurrency" runat="server" AutoPostBack="True" OnSelectedIndexChanged="ddCurrency_SelectedIndexChanged" />
<br /><span class="caption">Amount</span>
<asp:TextBox ID="txtAmount" runat="server" AutoPostBack="True" OnTextChanged="txtAmount_TextChanged" />
<asp:RequiredFieldValidator ID="rfvAmount" runat="server" ControlToValidate="txtAmount" ErrorMessage="*" Display="Dynamic" />
<asp:CompareValidator ID="CvAmount" runat="server" ControlToValidate="txtAmount" ErrorMessage="*" Display="Dynamic" Operator="DataTypeCheck" Type="Double" />
<br /><span class="caption">Tax Zone</span>
<asp:DropDownList ID="ddTaxZone" runat="server" />
<br /><span class="caption">Tax Amount</span>
<asp:TextBox ID="txtTaxAmount" runat="server" />
<asp:CompareValidator ID="CvTaxAmount" runat="server" ControlToValidate="txtTaxAmount" ErrorMessage="*" Display="Dynamic" Operator="DataTypeCheck" Type="Double" />
<br /><span class="caption">Net Amount</span>
<asp:TextBox ID="txtNetAmount" runat="server" AutoPostBack="True" />
<asp:CompareValidator ID="CvNetAmount" runat="server" ControlToValidate="txtNetAmount" ErrorMessage="*" Display="Dynamic" Operator="DataTypeCheck" Type="Double" />
<br /><span class="caption">Quantity</span>
<asp:TextBox ID="txtQuantity" runat="server" />
<br /><span class="caption">Billable</span>
<asp:CheckBox ID="chkBillable" runat="server" />
<br /><span class="caption">Status</span>
<asp:RadioButtonList ID="radStatus" runat="server" RepeatDirection="Horizontal" />
<asp:RequiredFieldValidator ID="rfvStatusId" runat="server" ControlToValidate="radStatus" ErrorMessage="*" Display="Dynamic" />
<asp:Button ID="btnSaveMore" runat="server" Text="Save &amp; add more" />
<asp:Button ID="imgSave" runat="server" Text="Save" />
<asp:Button ID="imgupdate" runat="server" Text="Update" />
<asp:Button ID="imgDelete" runat="server" Text="Delete" CausesValidation="False" />
<asp:Button ID="btnCancel" runat="server" Text="Cancel" CausesValidation="False" />
<uc:FormTagB ID="tagFormB" runat="server" />
</ContentTemplate></asp:UpdatePanel>
</ContentTemplate></asp:UpdatePanel>
<uc:FormTagC ID="tagFormC" runat="server" />
<asp:UpdatePanel ID="upSearch" runat="server" UpdateMode="Always"><ContentTemplate>
<asp:TextBox ID="txtSearch" runat="server" />
<asp:Button ID="btnSearch" runat="server" Text="Search" CausesValidation="False" />
<asp:ImageButton ID="btnExcel" runat="server" ImageUrl="~/images/blank.png" AlternateText="Excel" CausesValidation="False" />
<asp:ImageButton ID="btnWord" runat="server" ImageUrl="~/images/blank.png" AlternateText="Word" CausesValidation="False" />
<asp:ImageButton ID="btnPDF" runat="server" ImageUrl="~/images/blank.png" AlternateText="PDF" CausesValidation="False" />
<asp:ImageButton ID="btnCSV" runat="server" ImageUrl="~/images/blank.png" AlternateText="CSV" CausesValidation="False" />
</ContentTemplate></asp:UpdatePanel>
<asp:UpdatePanel ID="upGrid" runat="server" UpdateMode="Always"><ContentTemplate>
<asp:GridView ID="Grd" runat="server" CssClass="grid" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" DataKeyNames="AccountExpenseDetailId">
  <Columns>
    <asp:BoundField DataField="AccountExpenseDetailId" HeaderText="Account Expense Detail Id" SortExpression="AccountExpenseDetailId" Visible="False" />
    <asp:BoundField DataField="ID" HeaderText="ID" SortExpression="ID" />
    <asp:BoundField DataField="ExpenseEntryDate" HeaderText="Expense Entry Date" SortExpression="ExpenseEntryDate" />
    <asp:BoundField DataField="ProjectName" HeaderText="Project Name" SortExpression="ProjectName" />
    <asp:BoundField DataField="ExpenseName" HeaderText="Expense Name" SortExpression="ExpenseName" />
    <asp:BoundField DataField="Description" HeaderText="Description" SortExpression="Description" />
    <asp:BoundField DataField="Amount" HeaderText="Amount" SortExpression="Amount" />
    <asp:BoundField DataField="StatusName" HeaderText="Status Name" SortExpression="StatusName" />
    <asp:TemplateField>
      <ItemTemplate>
        <asp:LinkButton ID="lbtnEdit" runat="server" CommandName="Select" Text="Edit" CausesValidation="False" />
        <asp:HyperLink ID="hlAttachment" runat="server" Text="Attachments" NavigateUrl='<%# "AccountExpenseDetailAttachment.aspx?AccountExpenseDetailId=" + Eval("AccountExpenseDetailId") %>' />
      </ItemTemplate>
    </asp:TemplateField>
  </Columns>
</asp:GridView>
<asp:Label ID="lblNoRecordMessage" runat="server" Text="" Visible="False" ForeColor="Red" />
<asp:Button ID="btnback" runat="server" Text="Back" CausesValidation="False" />
<asp:Button ID="btnPrint" runat="server" Text="Print" OnClick="btnPrint_Click" CausesValidation="False" />
<asp:Button ID="btnAdd" runat="server" Text="Add New" CausesValidation="False" />
<asp:Button ID="btnSubmited" runat="server" Text="Submit" />
</ContentTemplate></asp:UpdatePanel>
<uc:FormTagD ID="FormTagD" runat="server" />
<uc:FormTagC ID="FormTagC1" runat="server" />
<asp:Label ID="labSubmittedBy" runat="server" Text="" Visible="False" ForeColor="Red" />
<asp:Label ID="labSubmittedOn" runat="server" Text="" Visible="False" ForeColor="Red" />
<asp:GridView ID="GrdApproval" runat="server" CssClass="grid" AutoGenerateColumns="True" />
<uc:FormTagD ID="FormTagD1" runat="server" />
</div>
</div>
</form>
</body>
</html>
