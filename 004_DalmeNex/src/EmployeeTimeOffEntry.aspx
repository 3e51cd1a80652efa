<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="EmployeeTimeOffEntry.aspx.vb" Inherits="DalmeNex.EmployeeTimeOffEntry" %>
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
<head id="hd" runat="server"><title>Employee Time Off Entry</title><link href="Styles/site.css" rel="stylesheet" type="text/css" /><script src="Scripts/site.js" type="text/javascript"></script></head>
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
<br /><span class="caption">Time off type</span>
<asp:DropDownList ID="ddTimeOffType" runat="server" />
<asp:RequiredFieldValidator ID="rfvTimeOffType" runat="server" ControlToValidate="ddTimeOffType" ErrorMessage="*" Display="Dynamic" />
<br /><span class="caption">Start Date</span>
<asp:TextBox ID="txtStartDate" runat="server" AutoPostBack="True" OnTextChanged="txtStartDate_TextChanged" />
<ajaxToolkit:CalendarExtender ID="CalendarExtender_StartDate" runat="server" TargetControlID="txtStartDate" />
<asp:RequiredFieldValidator ID="rfvStartDate" runat="server" ControlToValidate="txtStartDate" ErrorMessage="*" Display="Dynamic" />
<asp:CompareValidator ID="cvStartDate" runat="server" ControlToValidate="txtStartDate" ErrorMessage="*" Display="Dynamic" Operator="DataTypeCheck" Type="Date" />
<br /><span class="caption">End Date</span>
<asp:TextBox ID="txtEndDate" runat="server" AutoPostBack="True" OnTextChanged="txtEndDate_TextChanged" />
<ajaxToolkit:CalendarExtender ID="CalendarExtender_EndDate" runat="server" TargetControlID="txtEndDate" />
<asp:RequiredFieldValidator ID="rfvEndDate" runat="server" ControlToValidate="txtEndDate" ErrorMessage="*" Display="Dynamic" />
<asp:CompareValidator ID="cvEndDate" runat="server" ControlToValidate="txtEndDate" ErrorMessage="*" Display="Dynamic" Operator="DataTypeCheck" Type="Date" />
<asp:CompareValidator ID="cvToDate" runat="server" ControlToValidate="txtEndDate" ControlToCompare="txtStartDate" Operator="GreaterThanEqual" Type="Date" ErrorMessage="End date before start date" Display="Dynamic" />
<br /><span class="caption">Days off</span>
<asp:TextBox ID="txtDayOff" runat="server" AutoPostBack="True" />
<asp:RequiredFieldValidator ID="rfvDayOff" runat="server" ControlToValidate="txtDayOff" ErrorMessage="*" Display="Dynamic" />
<asp:CompareValidator ID="CvDayOff" runat="server" ControlToValidate="txtDayOff" ErrorMessage="*" Display="Dynamic" Operator="DataTypeCheck" Type="Double" />
<br /><span class="caption">Hours off</span>
<asp:TextBox ID="txtHoursOff" runat="server" />
<asp:CompareValidator ID="CvHoursOff" runat="server" ControlToValidate="txtHoursOff" ErrorMessage="*" Display="Dynamic" Operator="DataTypeCheck" Type="Double" />
<br /><span class="caption">Project Name</span>
<asp:DropDownList ID="ddProjectName" runat="server" />
<asp:RequiredFieldValidator ID="rfvddProject" runat="server" ControlToValidate="ddProjectName" ErrorMessage="*" Display="Dynamic" />
<br /><span class="caption">Description</span>
<asp:TextBox ID="txtDescription" runat="server" />
<br /><span class="caption">Status</span>
<asp:DropDownList ID="ddStatus" runat="server" />
<asp:RequiredFieldValidator ID="rfvStatusId" runat="server" ControlToValidate="ddStatus" ErrorMessage="*" Display="Dynamic" />
<asp:Button ID="btnSaveMore" runat="server" Text="Save &amp; add more" />
<asp:Button ID="imgSave" runat="server" Text="Save" />
<asp:Button ID="btnSubmit" runat="server" Text="Submit" />
<asp:Button ID="btnUnSubmit" runat="server" Text="Un Submit" CausesValidation="False" />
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
<asp:GridView ID="Grd" runat="server" CssClass="grid" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" DataKeyNames="EmployeeTimeOffId">
  <Columns>
    <asp:BoundField DataField="EmployeeTimeOffId" HeaderText="Id" SortExpression="EmployeeTimeOffId" Visible="False" />
    <asp:BoundField DataField="EmployeeId" HeaderText="Employee Id" SortExpression="EmployeeId" Visible="False" />
    <asp:BoundField DataField="TimeOffTypeId" HeaderText="Type Id" SortExpression="TimeOffTypeId" Visible="False" />
    <asp:BoundField DataField="Description" HeaderText="Description" SortExpression="Description" />
    <asp:BoundField DataField="TimeOffTypeName" HeaderText="Time Off Type" SortExpression="TimeOffTypeName" />
    <asp:BoundField DataField="HoursOff" HeaderText="Hours Off" SortExpression="HoursOff" />
    <asp:BoundField DataField="StartDate" HeaderText="Start Date" SortExpression="StartDate" />
    <asp:BoundField DataField="EndDate" HeaderText="End Date" SortExpression="EndDate" />
    <asp:BoundField DataField="StatusName" HeaderText="Status" SortExpression="StatusName" />
    <asp:TemplateField><ItemTemplate><asp:HyperLink ID="hlAudit" runat="server" Text="Audit" NavigateUrl='<%# "TimeOffAudit.aspx?TimeOffId=" + Eval("EmployeeTimeOffId") %>' /></ItemTemplate></asp:TemplateField>
    <asp:CommandField ShowSelectButton="True" SelectText="Edit" ButtonType="Link" />
  </Columns>
</asp:GridView>
<asp:Label ID="lblNoRecordMessage" runat="server" Text="" Visible="False" ForeColor="Red" />
<asp:Button ID="btnback" runat="server" Text="Back" CausesValidation="False" />
<asp:Button ID="btnAdd" runat="server" Text="Add New" CausesValidation="False" />
</ContentTemplate></asp:UpdatePanel>
<uc:FormTagD ID="FormTagD" runat="server" />
<uc:FormTagC ID="FormTagC1" runat="server" />
<asp:UpdatePanel ID="UpdatePanel2" runat="server" UpdateMode="Always"><ContentTemplate>
<asp:GridView ID="grdEmployeeTimeOffStatus" runat="server" CssClass="grid" AllowSorting="True" AutoGenerateColumns="False" DataKeyNames="EmployeeTimeOffStatusId">
  <Columns>
    <asp:BoundField DataField="EmployeeTimeOffStatusId" HeaderText="Employee Time Off Status Id" SortExpression="EmployeeTimeOffStatusId" Visible="False" />
    <asp:BoundField DataField="TimeOffTypeName" HeaderText="Time Off Type" SortExpression="TimeOffTypeName" />
    <asp:BoundField DataField="Earned" HeaderText="Earned" SortExpression="Earned" />
    <asp:BoundField DataField="Consumed" HeaderText="Consumed" SortExpression="Consumed" />
    <asp:BoundField DataField="Available" HeaderText="Available" SortExpression="Available" />
  </Columns>
</asp:GridView>
<asp:Label ID="lblNoRecordMessageStatus" runat="server" Text="" Visible="False" ForeColor="Red" />
</ContentTemplate></asp:UpdatePanel>
<uc:FormTagD ID="FormTagD1" runat="server" />
</div>
</div>
</form>
</body>
</html>
