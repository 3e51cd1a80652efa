<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="EmployeeTimeOffApproval.aspx.vb" Inherits="DalmeNex.EmployeeTimeOffApproval" %>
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
<head id="hd" runat="server"><title>Employee Time Off Approval</title><link href="Styles/site.css" rel="stylesheet" type="text/css" /><script src="Scripts/site.js" type="text/javascript"></script></head>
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
<asp:GridView ID="Grd" runat="server" CssClass="grid" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" DataKeyNames="EmployeeTimeOffAprovalId">
  <Columns>
    <asp:BoundField DataField="EmployeeName" HeaderText="Employee" SortExpression="EmployeeName" />
    <asp:BoundField DataField="TimeOffTypeName" HeaderText="Time Off Type" SortExpression="TimeOffTypeName" />
    <asp:BoundField DataField="Description" HeaderText="Description" SortExpression="Description" />
    <asp:BoundField DataField="DayOff" HeaderText="Days Off" SortExpression="DayOff" />
    <asp:BoundField DataField="HoursOff" HeaderText="Hours Off" SortExpression="HoursOff" />
    <asp:BoundField DataField="StartDate" HeaderText="Start Date" SortExpression="StartDate" />
    <asp:BoundField DataField="EndDate" HeaderText="End Date" SortExpression="EndDate" />
    <asp:BoundField DataField="SequenceOrder" HeaderText="Sequence" SortExpression="SequenceOrder" />
    <asp:TemplateField HeaderText="View">
      <ItemTemplate><asp:HyperLink ID="hlView" runat="server" Text="View" NavigateUrl='<%# String.Format("EmployeeTimeOffEntry.aspx?EmployeeTimeOffId={0}&Approval=1", Eval("EmployeeTimeOffId")) %>' /></ItemTemplate>
    </asp:TemplateField>
    <asp:TemplateField HeaderText="Approve / Reject">
      <ItemTemplate>
        <asp:Label ID="labEmployeeTimeOffAprovalId" runat="server" Text='<%# Eval("EmployeeTimeOffAprovalId") %>' style="display:none" />
        <asp:RadioButton ID="rbApproved" runat="server" GroupName="Approval" Text="Approve" />
        <asp:RadioButton ID="rbRejected" runat="server" GroupName="Approval" Text="Reject" />
        <asp:TextBox ID="txtApprovalComment" runat="server" TextMode="MultiLine" Rows="2" />
      </ItemTemplate>
    </asp:TemplateField>
  </Columns>
</asp:GridView>
<asp:Label ID="lblNoRecordMessage" runat="server" Text="" Visible="False" ForeColor="Red" />
<asp:Button ID="btnback" runat="server" Text="Back" CausesValidation="False" />
<asp:Button ID="btnUpdate" runat="server" Text="Update" />
<asp:Label ID="lblupdate" runat="server" Text="Record updated" Visible="False" ForeColor="Red" />
</ContentTemplate></asp:UpdatePanel>
<uc:FormTagD ID="FormTagD" runat="server" />
</div>
</div>
</form>
</body>
</html>
