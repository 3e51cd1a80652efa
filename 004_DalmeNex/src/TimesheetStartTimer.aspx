<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="TimesheetStartTimer.aspx.vb" Inherits="DalmeNex.TimesheetStartTimer" %>
<%@ Register Assembly="AjaxControlToolkit" Namespace="AjaxControlToolkit" TagPrefix="ajaxToolkit" %>
<%@ Register Src="~/FormTagA.ascx" TagName="FormTagA" TagPrefix="uc" %>
<%@ Register Src="~/FormTagB.ascx" TagName="FormTagB" TagPrefix="uc" %>
<%@ Register Src="~/HeaderTag.ascx" TagName="HeaderTag" TagPrefix="uc" %>
<%@ Register Src="~/StartTags.ascx" TagName="StartTags" TagPrefix="uc" %>
<!DOCTYPE html>
<html>
<head id="hd" runat="server"><title>Timer</title><link href="Styles/site.css" rel="stylesheet" type="text/css" /><script src="Scripts/site.js" type="text/javascript"></script><script type="text/javascript" src="Scripts/timesheet.js"></script></head>
<body>
<form id="frm" runat="server">
<ajaxToolkit:ToolkitScriptManager ID="ToolkitScriptManager1" runat="server" />
<uc:StartTags ID="tagStartTags" runat="server" />
<uc:HeaderTag ID="tagHeader" runat="server" />
<uc:FormTagA ID="tagFormA" runat="server" />
<br /><span class="caption">Clients</span>
<asp:DropDownList ID="ddClients" runat="server" AutoPostBack="True" />
<br /><span class="caption">Projects</span>
<asp:DropDownList ID="ddProjects" runat="server" AutoPostBack="True" />
<br /><span class="caption">Tasks</span>
<asp:DropDownList ID="ddTasks" runat="server" />
<asp:RequiredFieldValidator ID="rfvddTask" runat="server" ControlToValidate="ddTasks" ErrorMessage="*" Display="Dynamic" />
<br /><span class="caption">Date</span>
<asp:TextBox ID="txtDate" runat="server" />
<asp:RequiredFieldValidator ID="rfvTimeEntryDate" runat="server" ControlToValidate="txtDate" ErrorMessage="*" Display="Dynamic" />
<asp:CompareValidator ID="cvTimeEntryDate" runat="server" ControlToValidate="txtDate" ErrorMessage="*" Display="Dynamic" Operator="DataTypeCheck" Type="Date" />
<br /><span class="caption">Start Time</span>
<asp:TextBox ID="txtStartTime" runat="server" />
<br /><span class="caption">End Time</span>
<asp:TextBox ID="txtEndTime" runat="server" />
<br /><span class="caption">Total Time</span>
<asp:TextBox ID="txtTotalTime" runat="server" />
<asp:HiddenField ID="HF1" runat="server" />
<br /><span class="caption">Date Timer</span>
<asp:TextBox ID="DateTimer" runat="server" />
<asp:TextBox ID="Hidden" runat="server" style="display:none" />
<asp:TextBox ID="HiddenForInterval" runat="server" style="display:none" />
<asp:Button ID="btnStartTimer" runat="server" Text="Start" OnClientClick="return StartTimerFunction();" CausesValidation="False" />
<input type="button" id="btnPausingTheTimer" runat="server" value="Pause" onclick="PauseTimerFunction();" />
<asp:Button ID="btnEndTimer" runat="server" Text="End" />
<asp:Button ID="btnClose" runat="server" Text="Close" OnClientClick="window.close(); return false;" CausesValidation="False" />
<asp:Label ID="labNoTaskFound" runat="server" Text="No task found" Visible="False" />
<uc:FormTagB ID="tagFormB" runat="server" />
</form>
</body>
</html>
