<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="AccountExpenseAudit.aspx.vb" Inherits="DalmeNex.AccountExpenseAudit" %>
<%@ Register Assembly="AjaxControlToolkit" Namespace="AjaxControlToolkit" TagPrefix="ajaxToolkit" %>
<%@ Register Src="~/FormTagC.ascx" TagName="FormTagC" TagPrefix="uc" %>
<%@ Register Src="~/FormTagD.ascx" TagName="FormTagD" TagPrefix="uc" %>
<%@ Register Src="~/HeaderTag.ascx" TagName="HeaderTag" TagPrefix="uc" %>
<%@ Register Src="~/LeftMenu.ascx" TagName="LeftMenu" TagPrefix="uc" %>
<%@ Register Src="~/MenuTag.ascx" TagName="MenuTag" TagPrefix="uc" %>
<%@ Register Src="~/NavigationTag.ascx" TagName="NavigationTag" TagPrefix="uc" %>
<%@ Register Src="~/StartTags.ascx" TagName="StartTags" TagPrefix="uc" %>
<!DOCTYPE html>
<html>
<head id="hd" runat="server"><title>Account Expense Audit</title><link href="Styles/site.css" rel="stylesheet" type="text/css" /><script src="Scripts/site.js" type="text/javascript"></script></head>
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
<asp:GridView ID="Grd" runat="server" CssClass="grid" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" DataKeyNames="AccountExpenseAuditId">
  <Columns>
    <asp:BoundField DataField="AccountExpenseAuditId" HeaderText="Account Expense Audit Id" SortExpression="AccountExpenseAuditId" Visible="False" />
    <asp:BoundField DataField="UpdateDate" HeaderText="Update Date" SortExpression="UpdateDate" />
    <asp:BoundField DataField="FieldName" HeaderText="Field Name" SortExpression="FieldName" />
    <asp:BoundField DataField="OldValue" HeaderText="Old Value" SortExpression="OldValue" />
    <asp:BoundField DataField="NewValue" HeaderText="New Value" SortExpression="NewValue" />
    <asp:BoundField DataField="NameUpdateBy" HeaderText="Name Update By" SortExpression="NameUpdateBy" />
  </Columns>
</asp:GridView>
<asp:Label ID="lblNoRecordMessage" runat="server" Text="" Visible="False" ForeColor="Red" />
<asp:Button ID="btnback" runat="server" Text="Back" CausesValidation="False" />
</ContentTemplate></asp:UpdatePanel>
<uc:FormTagD ID="FormTagD" runat="server" />
<uc:FormTagC ID="FormTagC1" runat="server" />
<asp:UpdatePanel ID="UpdatePanel1" runat="server" UpdateMode="Always"><ContentTemplate>
<asp:TextBox ID="txtSearchDetail" runat="server" />
<asp:Button ID="btnSearchDetail" runat="server" Text="Search Detail" CausesValidation="False" />
<asp:ImageButton ID="btnExcelDetail" runat="server" ImageUrl="~/images/blank.png" AlternateText="Excel Detail" CausesValidation="False" />
<asp:ImageButton ID="btnWordDetail" runat="server" ImageUrl="~/images/blank.png" AlternateText="Word Detail" CausesValidation="False" />
<asp:ImageButton ID="btnPDFDetail" runat="server" ImageUrl="~/images/blank.png" AlternateText="PDFDetail" CausesValidation="False" />
<asp:ImageButton ID="btnCSVDetail" runat="server" ImageUrl="~/images/blank.png" AlternateText="CSVDetail" CausesValidation="False" />
</ContentTemplate></asp:UpdatePanel>
<asp:UpdatePanel ID="UpdatePanel2" runat="server" UpdateMode="Always"><ContentTemplate>
<asp:GridView ID="GrdDetail" runat="server" CssClass="grid" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" DataKeyNames="AccountExpenseDetailAuditId">
  <Columns>
    <asp:BoundField DataField="AccountExpenseDetailAuditId" HeaderText="Account Expense Detail Audit Id" SortExpression="AccountExpenseDetailAuditId" Visible="False" />
    <asp:BoundField DataField="UpdateDate" HeaderText="Update Date" SortExpression="UpdateDate" />
    <asp:BoundField DataField="ProjectName" HeaderText="Project Name" SortExpression="ProjectName" />
    <asp:BoundField DataField="ExpenseName" HeaderText="Expense Name" SortExpression="ExpenseName" />
    <asp:BoundField DataField="Amount" HeaderText="Amount" SortExpression="Amount" />
    <asp:BoundField DataField="FieldName" HeaderText="Field Name" SortExpression="FieldName" />
    <asp:BoundField DataField="OldValue" HeaderText="Old Value" SortExpression="OldValue" />
    <asp:BoundField DataField="NewValue" HeaderText="New Value" SortExpression="NewValue" />
    <asp:BoundField DataField="NameUpdateBy" HeaderText="Name Update By" SortExpression="NameUpdateBy" />
  </Columns>
</asp:GridView>
<asp:Label ID="lblNoRecordMessageDetail" runat="server" Text="" Visible="False" ForeColor="Red" />
<asp:Button ID="btnbackDetail" runat="server" Text="Back Detail" CausesValidation="False" />
</ContentTemplate></asp:UpdatePanel>
<uc:FormTagD ID="FormTagD1" runat="server" />
</div>
</div>
</form>
</body>
</html>
