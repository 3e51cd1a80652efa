<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="ClientEmployeeChangePassword.aspx.vb" Inherits="DalmeNex.ClientEmployeeChangePassword" %>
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
<head id="hd" runat="server"><title>Client Employee Change Password</title><link href="Styles/site.css" rel="stylesheet" type="text/css" /><script src="Scripts/site.js" type="text/javascript"></script></head>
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
<br /><span class="caption">Current Password</span> <asp:TextBox ID="txtCurrentPassword" runat="server" TextMode="Password" />
<asp:RequiredFieldValidator ID="ValCurrnetPasswordRequiredFieldValidator" runat="server" ControlToValidate="txtCurrentPassword" ErrorMessage="*" Display="Dynamic" />
<asp:RegularExpressionValidator ID="revPassword" runat="server" ControlToValidate="txtCurrentPassword" ErrorMessage="*" Display="Dynamic" ValidationExpression=".*" />
<asp:Label ID="LabCurrent" runat="server" Text="Current password is wrong" />
<br /><span class="caption">New Password</span> <asp:TextBox ID="TxtNewPassword" runat="server" TextMode="Password" />
<asp:RequiredFieldValidator ID="VaNewPasswordRequiredFieldValidator" runat="server" ControlToValidate="TxtNewPassword" ErrorMessage="*" Display="Dynamic" />
<asp:RegularExpressionValidator ID="RegularExpressionValidator1" runat="server" ControlToValidate="TxtNewPassword" ErrorMessage="*" Display="Dynamic" ValidationExpression=".*" />
<br /><span class="caption">Confirm New Password</span> <asp:TextBox ID="TxtConfirmNewPassword" runat="server" TextMode="Password" />
<asp:RequiredFieldValidator ID="valConfirmNewPasswordRequiredfieldvalidator1" runat="server" ControlToValidate="TxtConfirmNewPassword" ErrorMessage="*" Display="Dynamic" />
<asp:CompareValidator ID="valCompareValidator1" runat="server" ControlToValidate="TxtConfirmNewPassword" ControlToCompare="TxtNewPassword" ErrorMessage="Passwords do not match" Display="Dynamic" />
<asp:Button ID="imgupdate" runat="server" Text="Update" />
<asp:Button ID="btnback" runat="server" Text="Back" />
<asp:Label ID="labupdate" runat="server" Text="Record updated" />
<uc:FormTagB ID="tagFormB" runat="server" />
</ContentTemplate></asp:UpdatePanel>
</div>
</div>
</form>
</body>
</html>
