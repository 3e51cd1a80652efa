<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="EmployeeProfile.aspx.vb" Inherits="DalmeNex.EmployeeProfile" %>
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
<head id="hd" runat="server"><title>Employee Profile</title><link href="Styles/site.css" rel="stylesheet" type="text/css" /><script src="Scripts/site.js" type="text/javascript"></script></head>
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
<asp:Image ID="imgPic" runat="server" />
<br /><asp:TextBox ID="txtEmployeeId" runat="server" />
<asp:RequiredFieldValidator ID="Requiredfieldvalidator6" runat="server" ControlToValidate="txtEmployeeId" ErrorMessage="*" Display="Dynamic" />
<asp:CompareValidator ID="Comparevalidator5" runat="server" ControlToValidate="txtEmployeeId" ErrorMessage="*" Display="Dynamic" Operator="DataTypeCheck" Type="String" />
<asp:Label ID="LabEmployeeId" runat="server" Text="Employee Id" />
<br /><span class="caption">First Name</span> <asp:TextBox ID="txtFirstName" runat="server" />
<asp:RequiredFieldValidator ID="rfvFirstName" runat="server" ControlToValidate="txtFirstName" ErrorMessage="*" Display="Dynamic" />
<br /><span class="caption">MI</span> <asp:TextBox ID="txtMI" runat="server" />
<br /><span class="caption">Last Name</span> <asp:TextBox ID="txtLastName" runat="server" />
<asp:RequiredFieldValidator ID="rfvLastName" runat="server" ControlToValidate="txtLastName" ErrorMessage="*" Display="Dynamic" />
<br /><span class="caption">City</span> <asp:TextBox ID="txtCity" runat="server" />
<asp:RequiredFieldValidator ID="RequiredFieldValidator1" runat="server" ControlToValidate="txtCity" ErrorMessage="*" Display="Dynamic" />
<br /><span class="caption">Address Line1</span> <asp:TextBox ID="txtAddressLine1" runat="server" />
<asp:RequiredFieldValidator ID="rfvAddress" runat="server" ControlToValidate="txtAddressLine1" ErrorMessage="*" Display="Dynamic" />
<br /><span class="caption">Address Line2</span> <asp:TextBox ID="txtAddressLine2" runat="server" />
<br /><span class="caption">State</span> <asp:TextBox ID="txtState" runat="server" />
<br /><span class="caption">Zip</span> <asp:TextBox ID="txtZip" runat="server" />
<br /><span class="caption">Country</span> <asp:DropDownList ID="ddCountry" runat="server" />
<asp:RequiredFieldValidator ID="RequiredFieldValidator9" runat="server" ControlToValidate="ddCountry" ErrorMessage="*" Display="Dynamic" />
<br /><span class="caption">Home Phone</span> <asp:TextBox ID="txtHomePhone" runat="server" />
<br /><span class="caption">Cell Phone</span> <asp:TextBox ID="txtCellPhone" runat="server" />
<br /><span class="caption">Work Phone</span> <asp:TextBox ID="txtWorkPhone" runat="server" />
<ajaxToolkit:AsyncFileUpload ID="afuSignature" runat="server" />
<ajaxToolkit:AsyncFileUpload ID="afuPicture" runat="server" />
<br /><asp:CheckBox ID="chkShowPciture" runat="server" Text="Show Pciture" />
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
