<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="EmailServerInfo.aspx.vb" Inherits="DalmeNex.EmailServerInfo" %>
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
<head id="hd" runat="server"><title>Email Server Info</title><link href="Styles/site.css" rel="stylesheet" type="text/css" /><script src="Scripts/site.js" type="text/javascript"></script></head>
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
<br /><span class="caption">SMTPServer Name</span> <asp:TextBox ID="txtSMTPServerName" runat="server" />
<asp:RequiredFieldValidator ID="rfvSMTPServerName" runat="server" ControlToValidate="txtSMTPServerName" ErrorMessage="*" Display="Dynamic" />
<br /><span class="caption">Administrator Email Address</span> <asp:TextBox ID="txtAdministratorEmailAddress" runat="server" />
<asp:RequiredFieldValidator ID="rfvtxtAdministratorEmailAddress" runat="server" ControlToValidate="txtAdministratorEmailAddress" ErrorMessage="*" Display="Dynamic" />
<br /><span class="caption">SMTPUser Name</span> <asp:TextBox ID="txtSMTPUserName" runat="server" />
<asp:RequiredFieldValidator ID="rfvtxtSMTPUserName" runat="server" ControlToValidate="txtSMTPUserName" ErrorMessage="*" Display="Dynamic" />
<br /><span class="caption">SMTPUser Password</span> <asp:TextBox ID="txtSMTPUserPassword" runat="server" TextMode="Password" />
<asp:RequiredFieldValidator ID="rfvtxtSMTPUserPassword" runat="server" ControlToValidate="txtSMTPUserPassword" ErrorMessage="*" Display="Dynamic" />
<br /><span class="caption">Request Mail To</span> <asp:TextBox ID="txtRequestMailTo" runat="server" />
<br /><asp:CheckBox ID="chkAllowEmail" runat="server" Text="Allow Email" />
<br /><span class="caption">SMTPPort</span> <asp:TextBox ID="txtSMTPPort" runat="server" />
<asp:CompareValidator ID="CvSMTPPort" runat="server" ControlToValidate="txtSMTPPort" ErrorMessage="*" Display="Dynamic" Operator="DataTypeCheck" Type="String" />
<asp:RequiredFieldValidator ID="rfvtxtSMTPPort" runat="server" ControlToValidate="txtSMTPPort" ErrorMessage="*" Display="Dynamic" />
<br /><asp:CheckBox ID="chkSTMPSSL" runat="server" Text="STMPSSL" />
<asp:Button ID="imgupdate" runat="server" Text="Update" />
<asp:Button ID="btnback" runat="server" Text="Back" />
<asp:Label ID="LabEmail" runat="server" Text="Record updated" />
<uc:FormTagB ID="tagFormB" runat="server" />
</ContentTemplate></asp:UpdatePanel>
</div>
</div>
</form>
</body>
</html>
