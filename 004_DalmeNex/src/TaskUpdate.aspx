<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="TaskUpdate.aspx.vb" Inherits="DalmeNex.TaskUpdate" %>
<%@ Register Assembly="AjaxControlToolkit" Namespace="AjaxControlToolkit" TagPrefix="ajaxToolkit" %>
<%@ Register Src="~/FormTagA.ascx" TagName="FormTagA" TagPrefix="uc" %>
<%@ Register Src="~/FormTagB.ascx" TagName="FormTagB" TagPrefix="uc" %>
<%@ Register Src="~/HeaderTag.ascx" TagName="HeaderTag" TagPrefix="uc" %>
<%@ Register Src="~/LeftMenu.ascx" TagName="LeftMenu" TagPrefix="uc" %>
<%@ Register Src="~/MenuTag.ascx" TagName="MenuTag" TagPrefix="uc" %>
<%@ Register Src="~/NavigationTag.ascx" TagName="NavigationTag" TagPrefix="uc" %>
<%@ Register Src="~/StartTags.ascx" TagName="StartTags" TagPrefix="uc" %>
<!DOCTYPE html>
<html>
<head id="hd" runat="server"><title>Task Update</title><link href="Styles/site.css" rel="stylesheet" type="text/css" /><script src="Scripts/site.js" type="text/javascript"></script></head>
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
<uc:FormTagA ID="tagFormA" runat="server" />
<br /><asp:TextBox ID="txtID" runat="server" />
<asp:RequiredFieldValidator ID="rfvID" runat="server" ControlToValidate="txtID" ErrorMessage="*" Display="Dynamic" />
<asp:CompareValidator ID="CvID" runat="server" ControlToValidate="txtID" ErrorMessage="*" Display="Dynamic" Operator="DataTypeCheck" Type="String" />
<asp:Label ID="LabID" runat="server" Text="ID already exists" />
<br /><span class="caption">Milestone</span> <asp:DropDownList ID="ddMilestone" runat="server" />
<asp:RequiredFieldValidator ID="rfvMilestone" runat="server" ControlToValidate="ddMilestone" ErrorMessage="*" Display="Dynamic" />
<br /><span class="caption">Task Code</span> <asp:TextBox ID="txtTaskCode" runat="server" />
<br /><span class="caption">Task Name</span> <asp:TextBox ID="txtTaskName" runat="server" />
<asp:RequiredFieldValidator ID="rfvTaskName" runat="server" ControlToValidate="txtTaskName" ErrorMessage="*" Display="Dynamic" />
<br /><span class="caption">Task Desciption</span> <asp:TextBox ID="txtTaskDesciption" runat="server" />
<asp:RequiredFieldValidator ID="rfvTaskDesciption" runat="server" ControlToValidate="txtTaskDesciption" ErrorMessage="*" Display="Dynamic" />
<br /><span class="caption">Task Type</span> <asp:DropDownList ID="ddTaskType" runat="server" />
<asp:RequiredFieldValidator ID="rfvTaskType" runat="server" ControlToValidate="ddTaskType" ErrorMessage="*" Display="Dynamic" />
<br /><span class="caption">Duration</span> <asp:TextBox ID="txtDuration" runat="server" />
<asp:CompareValidator ID="CvDuration" runat="server" ControlToValidate="txtDuration" ErrorMessage="*" Display="Dynamic" Operator="DataTypeCheck" Type="String" />
<br /><span class="caption">Completed Persentage</span> <asp:TextBox ID="txtCompletedPersentage" runat="server" />
<asp:CompareValidator ID="CvCompletedPersentage" runat="server" ControlToValidate="txtCompletedPersentage" ErrorMessage="*" Display="Dynamic" Operator="DataTypeCheck" Type="Double" />
<br /><span class="caption">Start Date</span> <asp:TextBox ID="txtStartDate" runat="server" />
<ajaxToolkit:CalendarExtender ID="CalendarExtender_StartDate" runat="server" TargetControlID="txtStartDate" />
<asp:CompareValidator ID="cvStartDate" runat="server" ControlToValidate="txtStartDate" ErrorMessage="*" Display="Dynamic" Operator="DataTypeCheck" Type="Date" />
<br /><span class="caption">Due Date</span> <asp:TextBox ID="txtDueDate" runat="server" />
<ajaxToolkit:CalendarExtender ID="CalendarExtender_DueDate" runat="server" TargetControlID="txtDueDate" />
<asp:CompareValidator ID="cvDueDate" runat="server" ControlToValidate="txtDueDate" ErrorMessage="*" Display="Dynamic" Operator="DataTypeCheck" Type="Date" />
<br /><span class="caption">Task Status</span> <asp:DropDownList ID="ddTaskStatus" runat="server" />
<br /><span class="caption">Priority</span> <asp:DropDownList ID="ddPriority" runat="server" />
<br /><asp:CheckBox ID="chkAllEmployeeTask" runat="server" AutoPostBack="True" OnCheckedChanged="chkAllEmployeeTask_CheckedChanged" Text="All Employee Task" />
<br /><asp:CheckBox ID="chkAllProjectTask" runat="server" Text="All Project Task" />
<br /><span class="caption">Assigned To</span> <asp:CheckBoxList ID="chkAssignedTo" runat="server" />
<br /><asp:CheckBox ID="chkCompleted" runat="server" Text="Completed" />
<br /><asp:CheckBox ID="chkParentTask" runat="server" />
<br /><asp:CheckBox ID="chkBillable" runat="server" Text="Billable" />
<br /><span class="caption">Estimated Cost Currency</span> <asp:DropDownList ID="ddEstimatedCostCurrency" runat="server" />
<br /><span class="caption">Estimated Cost</span> <asp:TextBox ID="txtEstimatedCost" runat="server" />
<asp:CompareValidator ID="CvEstimatedCost" runat="server" ControlToValidate="txtEstimatedCost" ErrorMessage="*" Display="Dynamic" Operator="DataTypeCheck" Type="String" />
<br /><span class="caption">Estimated Time</span> <asp:TextBox ID="txtEstimatedTime" runat="server" />
<asp:CompareValidator ID="CvEstimatedTime" runat="server" ControlToValidate="txtEstimatedTime" ErrorMessage="*" Display="Dynamic" Operator="DataTypeCheck" Type="String" />
<br /><span class="caption">Work Type</span> <asp:DropDownList ID="ddWorkType" runat="server" />
<br /><span class="caption">Employee Rate Currency</span> <asp:DropDownList ID="ddEmployeeRateCurrency" runat="server" />
<br /><span class="caption">Employee Rate</span> <asp:TextBox ID="txtEmployeeRate" runat="server" />
<asp:CompareValidator ID="CvEmployeeRate" runat="server" ControlToValidate="txtEmployeeRate" ErrorMessage="*" Display="Dynamic" Operator="DataTypeCheck" Type="Double" />
<br /><span class="caption">Billing Rate Currency</span> <asp:DropDownList ID="ddBillingRateCurrency" runat="server" />
<br /><span class="caption">Billing Rate</span> <asp:TextBox ID="txtBillingRate" runat="server" />
<asp:CompareValidator ID="CvBillingRate" runat="server" ControlToValidate="txtBillingRate" ErrorMessage="*" Display="Dynamic" Operator="DataTypeCheck" Type="Double" />
<br /><span class="caption">Billing Rate Start Date</span> <asp:TextBox ID="txtBillingRateStartDate" runat="server" />
<ajaxToolkit:CalendarExtender ID="CalendarExtender_BillingRateStartDate" runat="server" TargetControlID="txtBillingRateStartDate" />
<asp:CompareValidator ID="cvBillingRateStartDate" runat="server" ControlToValidate="txtBillingRateStartDate" ErrorMessage="*" Display="Dynamic" Operator="DataTypeCheck" Type="Date" />
<br /><span class="caption">Billing Rate End Date</span> <asp:TextBox ID="txtBillingRateEndDate" runat="server" />
<ajaxToolkit:CalendarExtender ID="CalendarExtender_BillingRateEndDate" runat="server" TargetControlID="txtBillingRateEndDate" />
<asp:CompareValidator ID="cvBillingRateEndDate" runat="server" ControlToValidate="txtBillingRateEndDate" ErrorMessage="*" Display="Dynamic" Operator="DataTypeCheck" Type="Date" />
<br /><span class="caption">Status</span> <asp:RadioButtonList ID="radStatus" runat="server" RepeatDirection="Horizontal" />
<asp:RequiredFieldValidator ID="rfvStatusId" runat="server" ControlToValidate="ddTaskStatus" ErrorMessage="*" Display="Dynamic" />
<br /><asp:TextBox ID="txtParentTask" runat="server" />
<asp:TreeView ID="tvParentTask" runat="server" />
<asp:Button ID="imgupdate" runat="server" Text="Update" />
<asp:Button ID="btnback" runat="server" Text="Back" />
<asp:Label ID="LabParentTask" runat="server" Text="Parent Task" />
<uc:FormTagB ID="tagFormB" runat="server" />
</ContentTemplate></asp:UpdatePanel>
</div>
</div>
</form>
</body>
</html>
