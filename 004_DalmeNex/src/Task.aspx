<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="Task.aspx.vb" Inherits="DalmeNex.Task" %>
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
<head id="hd" runat="server"><title>Task</title><link href="Styles/site.css" rel="stylesheet" type="text/css" /><script src="Scripts/site.js" type="text/javascript"></script></head>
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
<asp:TextBox ID="txtID" runat="server" />
<asp:RequiredFieldValidator ID="rfvID" runat="server" ControlToValidate="txtID" ErrorMessage="*" Display="Dynamic" />
<asp:CompareValidator ID="CvID" runat="server" ControlToValidate="txtID" ErrorMessage="*" Display="Dynamic" Operator="DataTypeCheck" Type="String" />
<asp:Label ID="LabID" runat="server" Text="ID already exists" />
<br /><span class="caption">Milestone</span>
<asp:DropDownList ID="ddMilestone" runat="server" />
<asp:RequiredFieldValidator ID="rfvMilestone" runat="server" ControlToValidate="ddMilestone" ErrorMessage="*" Display="Dynamic" />
<asp:HyperLink ID="HL_Milestone" runat="server" Text="_Milestone" />
<br /><span class="caption">Task Code</span>
<asp:TextBox ID="txtTaskCode" runat="server" />
<br /><span class="caption">Task Name</span>
<asp:TextBox ID="txtTaskName" runat="server" />
<asp:RequiredFieldValidator ID="rfvTaskName" runat="server" ControlToValidate="txtTaskName" ErrorMessage="*" Display="Dynamic" />
<br /><span class="caption">Task Desciption</span>
<asp:TextBox ID="txtTaskDesciption" runat="server" />
<asp:RequiredFieldValidator ID="rfvTaskDesciption" runat="server" ControlToValidate="txtTaskDesciption" ErrorMessage="*" Display="Dynamic" />
<br /><span class="caption">Task Type</span>
<asp:DropDownList ID="ddTaskType" runat="server" />
<asp:RequiredFieldValidator ID="rfvTaskType" runat="server" ControlToValidate="ddTaskType" ErrorMessage="*" Display="Dynamic" />
<br /><span class="caption">Duration</span>
<asp:TextBox ID="txtDuration" runat="server" AutoPostBack="True" OnTextChanged="txtDuration_TextChanged" />
<asp:CompareValidator ID="CvDuration" runat="server" ControlToValidate="txtDuration" ErrorMessage="*" Display="Dynamic" Operator="DataTypeCheck" Type="Double" />
<br /><span class="caption">Completed Persentage</span>
<asp:TextBox ID="txtCompletedPersentage" runat="server" />
<asp:CompareValidator ID="CvCompletedPersentage" runat="server" ControlToValidate="txtCompletedPersentage" ErrorMessage="*" Display="Dynamic" Operator="DataTypeCheck" Type="Double" />
<br /><span class="caption">Start Date</span>
<asp:TextBox ID="txtStartDate" runat="server" AutoPostBack="True" OnTextChanged="txtStartDate_TextChanged" />
<ajaxToolkit:CalendarExtender ID="CalendarExtender_StartDate" runat="server" TargetControlID="txtStartDate" />
<asp:CompareValidator ID="cvStartDate" runat="server" ControlToValidate="txtStartDate" ErrorMessage="*" Display="Dynamic" Operator="DataTypeCheck" Type="Date" />
<asp:RequiredFieldValidator ID="rfvStartDate" runat="server" ControlToValidate="txtStartDate" ErrorMessage="*" Display="Dynamic" />
<br /><span class="caption">Due Date</span>
<asp:TextBox ID="txtDueDate" runat="server" AutoPostBack="True" OnTextChanged="txtDueDate_TextChanged" />
<ajaxToolkit:CalendarExtender ID="CalendarExtender_DueDate" runat="server" TargetControlID="txtDueDate" />
<asp:CompareValidator ID="cvDueDate" runat="server" ControlToValidate="txtDueDate" ControlToCompare="txtStartDate" Operator="GreaterThanEqual" Type="Date" ErrorMessage="Due date before start date" Display="Dynamic" />
<asp:RequiredFieldValidator ID="rfvDueDate" runat="server" ControlToValidate="txtDueDate" ErrorMessage="*" Display="Dynamic" />
<br /><span class="caption">Task Status</span>
<asp:DropDownList ID="ddTaskStatus" runat="server" />
<br /><span class="caption">Priority</span>
<asp:DropDownList ID="ddPriority" runat="server" />
<br /><span class="caption">All Employee Task</span>
<asp:CheckBox ID="chkAllEmployeeTask" runat="server" AutoPostBack="True" OnCheckedChanged="chkAllEmployeeTask_CheckedChanged" />
<br /><span class="caption">Assigned To</span>
<asp:CheckBoxList ID="chkAssignedTo" runat="server" />
<br /><span class="caption">Completed</span>
<asp:CheckBox ID="chkCompleted" runat="server" />
<br /><span class="caption">Parent Task</span>
<asp:CheckBox ID="chkParentTask" runat="server" />
<br /><span class="caption">Billable</span>
<asp:CheckBox ID="chkBillable" runat="server" />
<br /><span class="caption">Estimated Cost Currency</span>
<asp:DropDownList ID="ddEstimatedCostCurrency" runat="server" />
<br /><span class="caption">Estimated Cost</span>
<asp:TextBox ID="txtEstimatedCost" runat="server" />
<asp:CompareValidator ID="CvEstimatedCost" runat="server" ControlToValidate="txtEstimatedCost" ErrorMessage="*" Display="Dynamic" Operator="DataTypeCheck" Type="Double" />
<br /><span class="caption">Estimated Time</span>
<asp:TextBox ID="txtEstimatedTime" runat="server" />
<asp:CompareValidator ID="CvEstimatedTime" runat="server" ControlToValidate="txtEstimatedTime" ErrorMessage="*" Display="Dynamic" Operator="DataTypeCheck" Type="Double" />
<br /><span class="caption">Work Type</span>
<asp:DropDownList ID="ddWorkType" runat="server" />
<asp:LinkButton ID="lbtnBillingHistory" runat="server" Text="Lbtn Billing History" CausesValidation="False" />
<br /><span class="caption">Employee Rate Currency</span>
<asp:DropDownList ID="ddEmployeeRateCurrency" runat="server" />
<br /><span class="caption">Employee Rate</span>
<asp:TextBox ID="txtEmployeeRate" runat="server" />
<asp:CompareValidator ID="CvEmployeeRate" runat="server" ControlToValidate="txtEmployeeRate" ErrorMessage="*" Display="Dynamic" Operator="DataTypeCheck" Type="Double" />
<br /><span class="caption">Billing Rate Currency</span>
<asp:DropDownList ID="ddBillingRateCurrency" runat="server" />
<br /><span class="caption">Billing Rate</span>
<asp:TextBox ID="txtBillingRate" runat="server" />
<asp:CompareValidator ID="CvBillingRate" runat="server" ControlToValidate="txtBillingRate" ErrorMessage="*" Display="Dynamic" Operator="DataTypeCheck" Type="Double" />
<br /><span class="caption">Billing Rate Start Date</span>
<asp:TextBox ID="txtBillingRateStartDate" runat="server" />
<ajaxToolkit:CalendarExtender ID="CalendarExtender_BillingRateStartDate" runat="server" TargetControlID="txtBillingRateStartDate" />
<asp:CompareValidator ID="cvBillingRateStartDate" runat="server" ControlToValidate="txtBillingRateStartDate" ErrorMessage="*" Display="Dynamic" Operator="DataTypeCheck" Type="Date" />
<br /><span class="caption">Billing Rate End Date</span>
<asp:TextBox ID="txtBillingRateEndDate" runat="server" />
<ajaxToolkit:CalendarExtender ID="CalendarExtender_BillingRateEndDate" runat="server" TargetControlID="txtBillingRateEndDate" />
<asp:CompareValidator ID="cvBillingRateEndDate" runat="server" ControlToValidate="txtBillingRateEndDate" ControlToCompare="txtBillingRateStartDate" Operator="GreaterThanEqual" Type="Date" ErrorMessage="End date before start date" Display="Dynamic" />
<br /><span class="caption">Status</span>
<asp:RadioButtonList ID="radStatus" runat="server" RepeatDirection="Horizontal" />
<asp:RequiredFieldValidator ID="rfvStatusId" runat="server" ControlToValidate="radStatus" ErrorMessage="*" Display="Dynamic" />
<br /><span class="caption">Parent Task</span>
<asp:TextBox ID="txtParentTask" runat="server" />
<asp:TreeView ID="tvParentTask" runat="server" />
<asp:Button ID="btnSaveMore" runat="server" Text="Save &amp; add more" />
<asp:Button ID="imgSave" runat="server" Text="Save" />
<asp:Button ID="btnWizardSave" runat="server" Text="Save &amp; continue" OnClick="btnWizardSave_Click" />
<asp:Button ID="imgupdate" runat="server" Text="Update" />
<asp:Button ID="imgDelete" runat="server" Text="Delete" CausesValidation="False" />
<asp:Button ID="btnCancel" runat="server" Text="Cancel" CausesValidation="False" />
<asp:Label ID="LabParentTask" runat="server" Text="Parent Task" Visible="False" ForeColor="Red" />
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
<asp:GridView ID="Grd" runat="server" CssClass="grid" AllowSorting="True" AutoGenerateColumns="False" DataKeyNames="TaskId">
  <Columns>
    <asp:BoundField DataField="TaskId" HeaderText="Task Id" SortExpression="TaskId" Visible="False" />
    <asp:BoundField DataField="ID" HeaderText="ID" SortExpression="ID" />
    <asp:BoundField DataField="TaskCode" HeaderText="Code" SortExpression="TaskCode" />
    <asp:BoundField DataField="TaskName" HeaderText="Task" SortExpression="TaskName" HtmlEncode="False" />
    <asp:BoundField DataField="ProjectName" HeaderText="Project" SortExpression="ProjectName" />
    <asp:BoundField DataField="ClientName" HeaderText="Client" SortExpression="ClientName" />
    <asp:BoundField DataField="StartDate" HeaderText="Start Date" SortExpression="StartDate" />
    <asp:BoundField DataField="DueDate" HeaderText="Due Date" SortExpression="DueDate" />
    <asp:BoundField DataField="TaskStatusName" HeaderText="Task Status" SortExpression="TaskStatusName" />
    <asp:BoundField DataField="PriorityName" HeaderText="Priority" SortExpression="PriorityName" />
    <asp:BoundField DataField="StatusName" HeaderText="Status" SortExpression="StatusName" />
    <asp:HyperLinkField Text="Attachments" DataNavigateUrlFields="TaskId" DataNavigateUrlFormatString="TaskAttachment.aspx?TaskId={0}" />
    <asp:HyperLinkField Text="Billing history" DataNavigateUrlFields="TaskId" DataNavigateUrlFormatString="TaskBillingRateHistory.aspx?TaskId={0}" />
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
