<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="EmailNotificationTemplate.aspx.vb" Inherits="DalmeNex.EmailNotificationTemplate" %>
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
<head id="hd" runat="server"><title>Email Notification Template</title><link href="Styles/site.css" rel="stylesheet" type="text/css" /><script src="Scripts/site.js" type="text/javascript"></script></head>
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
<br /><span class="caption">Subject</span> <asp:TextBox ID="txtSubject" runat="server" />
<asp:RequiredFieldValidator ID="rfvSubject" runat="server" ControlToValidate="txtSubject" ErrorMessage="*" Display="Dynamic" />
<br /><span class="caption">Body</span> <asp:TextBox ID="txtBody" runat="server" />
<asp:RequiredFieldValidator ID="rfvBody" runat="server" ControlToValidate="txtBody" ErrorMessage="*" Display="Dynamic" />
<br /><span class="caption">Recipient Type</span> <asp:DropDownList ID="ddRecipientType" runat="server" />
<asp:RequiredFieldValidator ID="rfvRecipientType" runat="server" ControlToValidate="ddRecipientType" ErrorMessage="*" Display="Dynamic" />
<br /><span class="caption">Description</span> <asp:TextBox ID="txtDescription" runat="server" />
<br /><span class="caption">Status</span> <asp:RadioButtonList ID="radStatus" runat="server" RepeatDirection="Horizontal" />
<asp:Button ID="imgupdate" runat="server" Text="Update" />
<asp:Button ID="btnCancel" runat="server" Text="Cancel" />
<asp:Button ID="btnBack" runat="server" Text="Back" />
<asp:Label ID="LabEmail" runat="server" Text="Record updated" />
<uc:FormTagB ID="tagFormB" runat="server" />
</ContentTemplate></asp:UpdatePanel>
</div>
</div>
</form>
</body>
</html>
