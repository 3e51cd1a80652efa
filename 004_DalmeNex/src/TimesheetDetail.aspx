<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="TimesheetDetail.aspx.vb" Inherits="DalmeNex.TimesheetDetail" %>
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
<head id="hd" runat="server"><title>Timesheet Detail</title><link href="Styles/site.css" rel="stylesheet" type="text/css" /><script src="Scripts/site.js" type="text/javascript"></script></head>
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
<asp:GridView ID="Grd" runat="server" CssClass="grid" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" DataKeyNames="TimesheetId">
  <Columns>
    <asp:BoundField DataField="TimesheetId" HeaderText="Timesheet Id" SortExpression="TimesheetId" Visible="False" />
    <asp:BoundField DataField="Period" HeaderText="Period" SortExpression="Period" />
    <asp:BoundField DataField="TotalHours" HeaderText="Total Hours" SortExpression="TotalHours" />
    <asp:BoundField DataField="StatusName" HeaderText="Status Name" SortExpression="StatusName" />
    <asp:BoundField DataField="ApprovedOn" HeaderText="Approved On" SortExpression="ApprovedOn" />
    <asp:BoundField DataField="RejectedOn" HeaderText="Rejected On" SortExpression="RejectedOn" />
    <asp:BoundField DataField="SubmittedOn" HeaderText="Submitted On" SortExpression="SubmittedOn" />
    <asp:CommandField ShowSelectButton="True" SelectText="Edit" ButtonType="Link" />
  </Columns>
</asp:GridView>
<asp:Label ID="lblNoRecordMessage" runat="server" Text="" Visible="False" ForeColor="Red" />
<asp:Button ID="btnback" runat="server" Text="Back" CausesValidation="False" />
<asp:Button ID="btnAdd" runat="server" Text="Add New" CausesValidation="False" />
</ContentTemplate></asp:UpdatePanel>
<uc:FormTagD ID="FormTagD" runat="server" />
</div>
</div>
</form>
</body>
</html>
