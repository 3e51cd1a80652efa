<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="Project.aspx.vb" Inherits="DalmeNex.Project" %>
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
<head id="hd" runat="server"><title>Project</title><link href="Styles/site.css" rel="stylesheet" type="text/css" /><script src="Scripts/site.js" type="text/javascript"></script></head>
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
<br /><span class="caption">ID</span>
<asp:TextBox ID="txtID" runat="server" AutoPostBack="True" OnTextChanged="txtID_TextChanged" />
<asp:CompareValidator ID="CvID" runat="server" ControlToValidate="txtID" ErrorMessage="*" Display="Dynamic" Operator="DataTypeCheck" Type="String" />
<asp:Label ID="LabID" runat="server" Text="ID already exists" Visible="False" ForeColor="Red" />
<br /><span class="caption">Project Type</span>
<asp:DropDownList ID="ddProjectType" runat="server" />
<br /><span class="caption">Client</span>
<asp:DropDownList ID="ddClient" runat="server" AutoPostBack="True" />
<asp:RequiredFieldValidator ID="rfvClient" runat="server" ControlToValidate="ddClient" ErrorMessage="*" Display="Dynamic" />
<asp:HyperLink ID="HL_Client" runat="server" Text="_Client" />
<br /><span class="caption">Client Contact</span>
<asp:DropDownList ID="ddClientContact" runat="server" />
<br /><span class="caption">Client Department</span>
<asp:DropDownList ID="ddClientDepartment" runat="server" />
<br /><span class="caption">Project Code</span>
<asp:TextBox ID="txtProjectCode" runat="server" />
<br /><span class="caption">Project Name</span>
<asp:TextBox ID="txtProjectName" runat="server" />
<asp:RequiredFieldValidator ID="rfvProjectName" runat="server" ControlToValidate="txtProjectName" ErrorMessage="*" Display="Dynamic" />
<br /><span class="caption">Project Description</span>
<asp:TextBox ID="txtProjectDescription" runat="server" />
<br /><span class="caption">Start Date</span>
<asp:TextBox ID="txtStartDate" runat="server" AutoPostBack="True" OnTextChanged="txtStartDate_TextChanged" />
<ajaxToolkit:CalendarExtender ID="CalendarExtender_StartDate" runat="server" TargetControlID="txtStartDate" />
<asp:CompareValidator ID="cvStartDate" runat="server" ControlToValidate="txtStartDate" ErrorMessage="*" Display="Dynamic" Operator="DataTypeCheck" Type="Date" />
<asp:RequiredFieldValidator ID="rfvStartDate" runat="server" ControlToValidate="txtStartDate" ErrorMessage="*" Display="Dynamic" />
<br /><span class="caption">Due Date</span>
<asp:TextBox ID="txtDueDate" runat="server" />
<ajaxToolkit:CalendarExtender ID="CalendarExtender_DueDate" runat="server" TargetControlID="txtDueDate" />
<asp:CompareValidator ID="Comparevalidator1" runat="server" ControlToValidate="txtDueDate" ControlToCompare="txtStartDate" Operator="GreaterThanEqual" Type="Date" ErrorMessage="Due date before start date" Display="Dynamic" />
<asp:RequiredFieldValidator ID="Requiredfieldvalidator_txtDueDate" runat="server" ControlToValidate="txtDueDate" ErrorMessage="*" Display="Dynamic" />
<br /><span class="caption">Project Status</span>
<asp:DropDownList ID="ddProjectStatus" runat="server" />
<br /><span class="caption">Team Lead</span>
<asp:DropDownList ID="ddTeamLead" runat="server" />
<br /><span class="caption">Project Manager</span>
<asp:DropDownList ID="ddProjectManager" runat="server" />
<br /><span class="caption">Timesheet Approval Type</span>
<asp:DropDownList ID="ddTimesheetApprovalType" runat="server" />
<br /><span class="caption">Expense Approval Type</span>
<asp:DropDownList ID="ddExpenseApprovalType" runat="server" />
<br /><span class="caption">Duration</span>
<asp:TextBox ID="txtDuration" runat="server" AutoPostBack="True" OnTextChanged="txtDuration_TextChanged" />
<asp:CompareValidator ID="CvDuration" runat="server" ControlToValidate="txtDuration" ErrorMessage="*" Display="Dynamic" Operator="DataTypeCheck" Type="Double" />
<br /><span class="caption">Completed</span>
<asp:CheckBox ID="chkCompleted" runat="server" />
<br /><span class="caption">Default Billing Rate</span>
<asp:TextBox ID="txtDefaultBillingRate" runat="server" />
<asp:CompareValidator ID="CvDefaultBillingRate" runat="server" ControlToValidate="txtDefaultBillingRate" ErrorMessage="*" Display="Dynamic" Operator="DataTypeCheck" Type="Double" />
<br /><span class="caption">Project Billing Type</span>
<asp:DropDownList ID="ddProjectBillingType" runat="server" />
<br /><span class="caption">Billing Rate Type</span>
<asp:DropDownList ID="ddBillingRateType" runat="server" AutoPostBack="True" OnSelectedIndexChanged="ddBillingRateType_SelectedIndexChanged" />
<br /><span class="caption">Status</span>
<asp:RadioButtonList ID="radStatus" runat="server" RepeatDirection="Horizontal" />
<asp:RequiredFieldValidator ID="rfvStatusId" runat="server" ControlToValidate="radStatus" ErrorMessage="*" Display="Dynamic" />
<br /><span class="caption">Employees</span>
<asp:CheckBoxList ID="chckEmployees" runat="server" />
<asp:Button ID="btnSaveMore" runat="server" Text="Save &amp; add more" />
<asp:Button ID="imgSave" runat="server" Text="Save" />
<asp:Button ID="btnProjectEmployeebillingRate" runat="server" Text="Project Employeebilling Rate" />
<asp:Button ID="btnRoleWisebillingRate" runat="server" Text="Role Wisebilling Rate" />
<asp:Button ID="btnWizardSave" runat="server" Text="Save &amp; continue" OnClick="btnWizardSave_Click" />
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
<asp:GridView ID="Grd" runat="server" CssClass="grid" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" DataKeyNames="ProjectId">
  <Columns>
    <asp:BoundField DataField="ProjectId" HeaderText="Project Id" SortExpression="ProjectId" Visible="False" />
    <asp:BoundField DataField="ID" HeaderText="ID" SortExpression="ID" />
    <asp:BoundField DataField="ProjectCode" HeaderText="Code" SortExpression="ProjectCode" />
    <asp:BoundField DataField="ProjectName" HeaderText="Project" SortExpression="ProjectName" />
    <asp:BoundField DataField="ClientName" HeaderText="Client" SortExpression="ClientName" />
    <asp:BoundField DataField="DepartmentName" HeaderText="Department" SortExpression="DepartmentName" />
    <asp:BoundField DataField="StartDate" HeaderText="Start Date" SortExpression="StartDate" />
    <asp:BoundField DataField="ProjectStatusName" HeaderText="Project Status" SortExpression="ProjectStatusName" />
    <asp:HyperLinkField Text="Tasks" DataNavigateUrlFields="ProjectId" DataNavigateUrlFormatString="Task.aspx?ProjectId={0}" />
    <asp:HyperLinkField Text="Milestones" DataNavigateUrlFields="ProjectId" DataNavigateUrlFormatString="ProjectMilestone.aspx?ProjectId={0}&amp;FromProject=1" />
    <asp:HyperLinkField Text="Attachments" DataNavigateUrlFields="ProjectId" DataNavigateUrlFormatString="ProjectAttachment.aspx?ProjectId={0}" />
    <asp:HyperLinkField Text="Gantt" DataNavigateUrlFields="ProjectId" DataNavigateUrlFormatString="Gantt.aspx?ProjectId={0}" />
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
