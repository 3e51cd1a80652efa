<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="AllEmployeesReport.aspx.vb" Inherits="DalmeNex.AllEmployeesReport" %>
<%@ Register Assembly="AjaxControlToolkit" Namespace="AjaxControlToolkit" TagPrefix="ajaxToolkit" %>
<%@ Register Assembly="Microsoft.ReportViewer.WebForms" Namespace="Microsoft.Reporting.WebForms" TagPrefix="rsweb" %>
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
<head id="hd" runat="server"><title>All Employees Report</title><link href="Styles/site.css" rel="stylesheet" type="text/css" /><script src="Scripts/site.js" type="text/javascript"></script></head>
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
<br /><span class="caption">Location</span> <asp:DropDownList ID="ddlocation" runat="server" />
<br /><span class="caption">Role</span> <asp:DropDownList ID="ddRole" runat="server" />
<br /><span class="caption">Department</span> <asp:DropDownList ID="ddDepartment" runat="server" />
<br /><span class="caption">Status</span> <asp:RadioButtonList ID="radStatus" runat="server" RepeatDirection="Horizontal" />
<asp:Button ID="btnsearch" runat="server" Text="Search" />
<asp:Button ID="btnCancel" runat="server" Text="Cancel" />
<asp:Button ID="btnback" runat="server" Text="Back" />
<uc:FormTagB ID="tagFormB" runat="server" />
</ContentTemplate><Triggers><asp:PostBackTrigger ControlID="btnsearch" /></Triggers></asp:UpdatePanel>
<uc:FormTagC ID="tagFormC" runat="server" />
<rsweb:ReportViewer ID="rv" runat="server" Width="100%" />
<uc:FormTagD ID="FormTagD" runat="server" />
</div>
</div>
</form>
</body>
</html>
