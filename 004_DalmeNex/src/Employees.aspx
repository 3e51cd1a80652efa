<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="Employees.aspx.vb" Inherits="DalmeNex.EmployeeList" %>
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
<head id="hd" runat="server"><title>Employees</title><link href="Styles/site.css" rel="stylesheet" type="text/css" /><script src="Scripts/site.js" type="text/javascript"></script></head>
<body>
<form id="frm" runat="server">
<ajaxToolkit:ToolkitScriptManager ID="ToolkitScriptManager1" runat="server" />
<uc:StartTags ID="tagStartTags" runat="server" />
<uc:MenuTag ID="tagMenu" runat="server" />
<div class="page">
<uc:LeftMenu ID="tagLeftMenu1" runat="server" />
<div class="content">
<uc:HeaderTag ID="tagHeader" runat="server" />
<uc:NavigationTag ID="tagNavigation" runat="server" />
<asp:Panel ID="upAddIn" runat="server" Visible="False">
<uc:FormTagA ID="tagFormA" runat="server" />
<asp:Panel ID="panNew" runat="server">
<br /><span class="caption">ID</span> <asp:TextBox ID="txtID" runat="server" />
<asp:Label ID="LabID" runat="server" Text="ID already exists" Visible="False" />
<br /><span class="caption">First Name</span> <asp:TextBox ID="txtFirstName" runat="server" />
<asp:RequiredFieldValidator ID="rfvFirstName" runat="server" ControlToValidate="txtFirstName" ErrorMessage="*" Display="Dynamic" />
<br /><span class="caption">Last Name</span> <asp:TextBox ID="txtLastName" runat="server" />
<br /><span class="caption">Login Email Address</span> <asp:TextBox ID="txtLoginId" runat="server" />
<asp:RequiredFieldValidator ID="rfvLoginId" runat="server" ControlToValidate="txtLoginId" ErrorMessage="*" Display="Dynamic" />
<asp:Label ID="LabLoginId" runat="server" Text="Login already in use" Visible="False" />
<br /><span class="caption">Password</span> <asp:TextBox ID="txtPassword" runat="server" TextMode="Password" />
<asp:RequiredFieldValidator ID="rfvPassword" runat="server" ControlToValidate="txtPassword" ErrorMessage="*" Display="Dynamic" />
</asp:Panel>
<br /><span class="caption">Time Off Approval</span> <asp:DropDownList ID="ddTimeOffApproval" runat="server" />
<br /><span class="caption">Time Off Policy</span> <asp:DropDownList ID="ddTimeOffPolicy" runat="server" />
<br /><asp:Button ID="imgSave" runat="server" Text="Save" />
<asp:Button ID="imgupdate" runat="server" Text="Update" />
<asp:Button ID="btnCancel" runat="server" Text="Cancel" CausesValidation="False" />
<uc:FormTagB ID="tagFormB" runat="server" />
</asp:Panel>
<uc:FormTagC ID="tagFormC" runat="server" />
<asp:GridView ID="Grd" runat="server" CssClass="grid" AutoGenerateColumns="False" DataKeyNames="EmployeeId">
  <Columns>
    <asp:BoundField DataField="ID" HeaderText="ID" />
    <asp:BoundField DataField="FullName" HeaderText="Name" />
    <asp:BoundField DataField="LoginId" HeaderText="Login" />
    <asp:HyperLinkField Text="Roles" DataNavigateUrlFields="EmployeeId" DataNavigateUrlFormatString="EmployeeRoles.aspx?EmployeeId={0}" />
    <asp:HyperLinkField Text="Projects" DataNavigateUrlFields="EmployeeId" DataNavigateUrlFormatString="ProjectEmployee.aspx?EmployeeId={0}" />
    <asp:HyperLinkField Text="Rates" DataNavigateUrlFields="EmployeeId" DataNavigateUrlFormatString="EmployeeBillingRateHistory.aspx?EmployeeId={0}" />
    <asp:HyperLinkField Text="Time Off" DataNavigateUrlFields="EmployeeId" DataNavigateUrlFormatString="EmployeeTimeOffStatus.aspx?EmployeeId={0}" />
    <asp:CommandField ShowSelectButton="True" SelectText="Edit" ButtonType="Link" />
  </Columns>
</asp:GridView>
<asp:Label ID="labUsers" runat="server" Text="All users of the licence are in use" Visible="False" />
<asp:Button ID="btnback" runat="server" Text="Back" CausesValidation="False" />
<asp:Button ID="btnAdd" runat="server" Text="Add New" CausesValidation="False" />
<uc:FormTagD ID="FormTagD" runat="server" />
</div>
</div>
</form>
</body>
</html>
