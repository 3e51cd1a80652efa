<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="Dashboard.aspx.vb" Inherits="DalmeNex.Dashboard" %>
<%@ Register Src="~/StartTags.ascx" TagName="StartTags" TagPrefix="uc" %>
<%@ Register Src="~/MenuTag.ascx" TagName="MenuTag" TagPrefix="uc" %>
<%@ Register Src="~/LeftMenu.ascx" TagName="LeftMenu" TagPrefix="uc" %>
<%@ Register Src="~/HeaderTag.ascx" TagName="HeaderTag" TagPrefix="uc" %>
<%@ Register Src="~/NavigationTag.ascx" TagName="NavigationTag" TagPrefix="uc" %>
<!DOCTYPE html>
<html>
<head runat="server">
<title>Dashboard</title>
<link href="Styles/site.css" rel="stylesheet" type="text/css" />
<script src="Scripts/site.js" type="text/javascript"></script>
</head>
<body>
<form id="frm" runat="server">
<ajaxToolkit:ToolkitScriptManager ID="ToolkitScriptManager1" runat="server" />
<asp:Panel ID="panelUpdateProgress" runat="server" CssClass="progress" style="display:none">Please wait ...</asp:Panel>
<asp:UpdateProgress ID="UpdateProg1" runat="server"><ProgressTemplate>Please wait ...</ProgressTemplate></asp:UpdateProgress>
<ajaxToolkit:ModalPopupExtender ID="ModalProgress" runat="server" TargetControlID="panelUpdateProgress" PopupControlID="panelUpdateProgress" BackgroundCssClass="modalBackground" />
<uc:StartTags ID="tagStartTags" runat="server" />
<uc:MenuTag ID="tagMenu" runat="server" />
<div class="page">
<uc:LeftMenu ID="tagLeftMenu1" runat="server" />
<div class="content">
<uc:HeaderTag ID="tagHeader" runat="server" />
<uc:NavigationTag ID="tagNavigation" runat="server" />
<div class="charts">
<asp:UpdatePanel ID="upGrid" runat="server"><ContentTemplate>
<div class="chart"><h3>Projects by status</h3>
<asp:Chart ID="chtProject" runat="server" Width="360px" Height="260px">
<Series>
<asp:Series Name="Series1" ChartArea="ChtAreaProject"></asp:Series>
</Series>
<ChartAreas><asp:ChartArea Name="ChtAreaProject"></asp:ChartArea></ChartAreas>
<Legends><asp:Legend Name="Legend1"></asp:Legend></Legends>
</asp:Chart>
</div></ContentTemplate></asp:UpdatePanel>
<asp:UpdatePanel ID="UpdatePanel1" runat="server"><ContentTemplate>
<div class="chart"><h3>Tasks by status</h3>
<asp:Chart ID="chtTask" runat="server" Width="360px" Height="260px">
<Series>
<asp:Series Name="Series1" ChartArea="ChtAreaTask"></asp:Series>
</Series>
<ChartAreas><asp:ChartArea Name="ChtAreaTask"></asp:ChartArea></ChartAreas>
<Legends><asp:Legend Name="Legend1"></asp:Legend></Legends>
</asp:Chart>
</div></ContentTemplate></asp:UpdatePanel>
<asp:UpdatePanel ID="UpdatePanel2" runat="server"><ContentTemplate>
<div class="chart"><h3>Tasks by duration</h3>
<asp:Chart ID="chtTaskDuration" runat="server" Width="360px" Height="260px">
<Series>
<asp:Series Name="Series1" ChartArea="ChtAreaTaskDuration"></asp:Series>
</Series>
<ChartAreas><asp:ChartArea Name="ChtAreaTaskDuration"></asp:ChartArea></ChartAreas>
<Legends><asp:Legend Name="Legend1"></asp:Legend></Legends>
</asp:Chart>
</div></ContentTemplate></asp:UpdatePanel>
<asp:UpdatePanel ID="UpdatePanel3" runat="server"><ContentTemplate>
<div class="chart"><h3>Tasks by completion</h3>
<asp:Chart ID="ChtTaskCompleted" runat="server" Width="360px" Height="260px">
<Series>
<asp:Series Name="Series1" ChartArea="ChtAreaTaskCompleted"></asp:Series>
</Series>
<ChartAreas><asp:ChartArea Name="ChtAreaTaskCompleted"></asp:ChartArea></ChartAreas>
<Legends><asp:Legend Name="Legend1"></asp:Legend></Legends>
</asp:Chart>
</div></ContentTemplate></asp:UpdatePanel>
<asp:UpdatePanel ID="UpdatePanel9" runat="server"><ContentTemplate>
<div class="chart"><h3>Actual and estimated amount per project</h3>
<asp:Chart ID="chProgress" runat="server" Width="360px" Height="260px">
<Series>
<asp:Series Name="Default" ChartArea="ChartArea1"></asp:Series>
<asp:Series Name="Default1" ChartArea="ChartArea1"></asp:Series>
</Series>
<ChartAreas><asp:ChartArea Name="ChartArea1"></asp:ChartArea></ChartAreas>
<Legends><asp:Legend Name="Legend1"></asp:Legend></Legends>
</asp:Chart>
</div></ContentTemplate></asp:UpdatePanel>
<asp:UpdatePanel ID="UpdatePanel10" runat="server"><ContentTemplate>
<div class="chart"><h3>Actual and estimated time per project</h3>
<asp:Chart ID="chProgress1" runat="server" Width="360px" Height="260px">
<Series>
<asp:Series Name="Default" ChartArea="ChartArea1"></asp:Series>
<asp:Series Name="Default1" ChartArea="ChartArea1"></asp:Series>
</Series>
<ChartAreas><asp:ChartArea Name="ChartArea1"></asp:ChartArea></ChartAreas>
<Legends><asp:Legend Name="Legend1"></asp:Legend></Legends>
</asp:Chart>
</div></ContentTemplate></asp:UpdatePanel>
</div>
<div class="box listbox"><div class="boxbody">
<h3>Open timesheet periods</h3>
<asp:UpdatePanel ID="UpdatePanel4" runat="server"><ContentTemplate>
<asp:GridView ID="GrdOpenTimesheetPeriods" runat="server" AutoGenerateColumns="False" AllowPaging="True" PageSize="5" CssClass="grid" EmptyDataText="No open timesheet periods.">
<Columns>
<asp:HyperLinkField DataTextField="Period" HeaderText="Period" NavigateUrl="TimesheetDetail.aspx" />
<asp:TemplateField HeaderText="Duration"><ItemTemplate><%# GetTimeDisplay((decimal)Eval("Duration")) %></ItemTemplate></asp:TemplateField>
<asp:BoundField DataField="Hours" HeaderText="Hours" />
<asp:BoundField DataField="Status" HeaderText="Status" />
</Columns>
</asp:GridView>
</ContentTemplate></asp:UpdatePanel>
<h3>Task summary</h3>
<asp:UpdatePanel ID="UpdatePanel5" runat="server"><ContentTemplate>
<asp:GridView ID="grdTaskSummary" runat="server" AutoGenerateColumns="False" AllowPaging="True" PageSize="5" CssClass="grid" EmptyDataText="No tasks.">
<Columns>
<asp:BoundField DataField="Project" HeaderText="Project" />
<asp:BoundField DataField="StatusName" HeaderText="Status" />
<asp:BoundField DataField="Count" HeaderText="Tasks" />
</Columns>
</asp:GridView>
</ContentTemplate></asp:UpdatePanel>
<h3>My tasks</h3>
<asp:UpdatePanel ID="UpdatePanel6" runat="server"><ContentTemplate>
<asp:GridView ID="grdTask" runat="server" AutoGenerateColumns="False" AllowPaging="True" PageSize="5" CssClass="grid" EmptyDataText="No tasks.">
<Columns>
<asp:BoundField DataField="Id" HeaderText="ID" />
<asp:HyperLinkField DataTextField="TaskName" HeaderText="Task" DataNavigateUrlFields="TaskId" DataNavigateUrlFormatString="TaskUpdate.aspx?TaskId={0}" />
<asp:BoundField DataField="Project" HeaderText="Project" />
<asp:BoundField DataField="Type" HeaderText="Type" />
<asp:BoundField DataField="Priority" HeaderText="Priority" />
<asp:BoundField DataField="StatusName" HeaderText="Status" />
</Columns>
</asp:GridView>
</ContentTemplate></asp:UpdatePanel>
<h3>Reported tasks</h3>
<asp:UpdatePanel ID="UpdatePanel7" runat="server"><ContentTemplate>
<asp:GridView ID="grdReportedTasks" runat="server" AutoGenerateColumns="False" AllowPaging="True" PageSize="5" CssClass="grid" EmptyDataText="No reported tasks.">
<Columns>
<asp:BoundField DataField="Id" HeaderText="ID" />
<asp:HyperLinkField DataTextField="TaskName" HeaderText="Task" DataNavigateUrlFields="TaskId" DataNavigateUrlFormatString="TaskUpdate.aspx?TaskId={0}" />
<asp:BoundField DataField="Project" HeaderText="Project" />
<asp:BoundField DataField="Type" HeaderText="Type" />
<asp:BoundField DataField="Priority" HeaderText="Priority" />
<asp:BoundField DataField="StatusName" HeaderText="Status" />
</Columns>
</asp:GridView>
</ContentTemplate></asp:UpdatePanel>
<h3>My projects</h3>
<asp:UpdatePanel ID="UpdatePanel8" runat="server"><ContentTemplate>
<asp:GridView ID="grdProject" runat="server" AutoGenerateColumns="False" AllowPaging="True" PageSize="5" CssClass="grid" EmptyDataText="No projects.">
<Columns>
<asp:BoundField DataField="Code" HeaderText="Code" />
<asp:BoundField DataField="ProjectName" HeaderText="Project" />
<asp:BoundField DataField="ClientName" HeaderText="Client" />
<asp:BoundField DataField="StartDate" HeaderText="Start" />
<asp:BoundField DataField="Deadline" HeaderText="Deadline" />
<asp:BoundField DataField="StatusName" HeaderText="Status" />
<asp:TemplateField HeaderText="Schedule"><ItemTemplate><%# GetScheduleStatus((DateTime)Eval("DueDate")) %></ItemTemplate></asp:TemplateField>
</Columns>
</asp:GridView>
</ContentTemplate></asp:UpdatePanel>
</div></div>
</div>
</div>
</form>
</body>
</html>
