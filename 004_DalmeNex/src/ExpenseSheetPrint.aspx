<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="ExpenseSheetPrint.aspx.vb" Inherits="DalmeNex.ExpenseSheetPrint" %>
<%@ Register Assembly="AjaxControlToolkit" Namespace="AjaxControlToolkit" TagPrefix="ajaxToolkit" %>
<%@ Register Src="~/HeaderTag.ascx" TagName="HeaderTag" TagPrefix="uc" %>
<%@ Register Src="~/LeftMenu.ascx" TagName="LeftMenu" TagPrefix="uc" %>
<%@ Register Src="~/MenuTag.ascx" TagName="MenuTag" TagPrefix="uc" %>
<%@ Register Src="~/NavigationTag.ascx" TagName="NavigationTag" TagPrefix="uc" %>
<%@ Register Src="~/StartTags.ascx" TagName="StartTags" TagPrefix="uc" %>
<!DOCTYPE html>
<html>
<head id="hd" runat="server"><title>Expense Sheet Print</title><link href="Styles/site.css" rel="stylesheet" type="text/css" /><script src="Scripts/site.js" type="text/javascript"></script></head>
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
<asp:Label ID="lbl" runat="server" Text="Employee Name" />
<asp:Label ID="labEmployeeName" runat="server" Text="" />
<asp:Label ID="lbl1" runat="server" Text="Description" />
<asp:Label ID="labDescription" runat="server" Text="" />
<asp:Label ID="lbl2" runat="server" Text="Expense Date" />
<asp:Label ID="labExpenseDate" runat="server" Text="" />
<asp:Label ID="lbl3" runat="server" Text="Reimbursement Currency" />
<asp:Label ID="labReimbursementCurrency" runat="server" Text="" />
<asp:Label ID="lbl4" runat="server" Text="Total Reimbursement" />
<asp:Label ID="labTotalReimbursement" runat="server" Text="" />
<asp:Label ID="lbl5" runat="server" Text="Expense Sheet Status" />
<asp:Label ID="labExpenseSheetStatus" runat="server" Text="" />
<asp:GridView ID="Grd" runat="server" CssClass="grid" AutoGenerateColumns="False" DataKeyNames="AccountExpenseDetailId">
  <Columns>
    <asp:BoundField DataField="AccountExpenseDetailId" HeaderText="Account Expense Detail Id" Visible="False" />
    <asp:BoundField DataField="ID" HeaderText="ID" />
    <asp:BoundField DataField="ExpenseEntryDate" HeaderText="Expense Entry Date" />
    <asp:BoundField DataField="ProjectName" HeaderText="Project Name" />
    <asp:BoundField DataField="ExpenseName" HeaderText="Expense Name" />
    <asp:BoundField DataField="Description" HeaderText="Description" />
    <asp:BoundField DataField="Amount" HeaderText="Amount" />
    <asp:BoundField DataField="StatusName" HeaderText="Status Name" />
  </Columns>
</asp:GridView>
<asp:Image ID="imgSig" runat="server" />
<asp:Button ID="btnPrint" runat="server" Text="Print" CausesValidation="False" />
<asp:Button ID="btnBack" runat="server" Text="Back" CausesValidation="False" />
</div>
</div>
</form>
</body>
</html>
