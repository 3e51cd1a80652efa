<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="ClientEmployee.aspx.vb" Inherits="DalmeNex.ClientEmployee" %>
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
<head id="hd" runat="server"><title>Client Employee</title><link href="Styles/site.css" rel="stylesheet" type="text/css" /><script src="Scripts/site.js" type="text/javascript"></script></head>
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
<asp:Label ID="LabPrefix" runat="server" Text="Prefix" />
<br /><asp:DropDownList ID="ddPrefix" runat="server" />
<asp:RequiredFieldValidator ID="rfvPrefix" runat="server" ControlToValidate="ddPrefix" ErrorMessage="*" Display="Dynamic" />
<asp:Label ID="LabeFirstName" runat="server" Text="E First Name" />
<br /><asp:TextBox ID="txtFirstName" runat="server" />
<asp:RequiredFieldValidator ID="rfvFirstName" runat="server" ControlToValidate="txtFirstName" ErrorMessage="*" Display="Dynamic" />
<asp:Label ID="LabMiddleInitial" runat="server" Text="Middle Initial" />
<br /><asp:TextBox ID="txtMiddleInitial" runat="server" />
<asp:Label ID="LabLastName" runat="server" Text="Last Name" />
<br /><asp:TextBox ID="txtLastName" runat="server" />
<asp:RequiredFieldValidator ID="rfvLastName" runat="server" ControlToValidate="txtLastName" ErrorMessage="*" Display="Dynamic" />
<asp:Label ID="LabStatus" runat="server" Text="Status" />
<br /><asp:RadioButtonList ID="radStatus" runat="server" RepeatDirection="Horizontal" />
<asp:RequiredFieldValidator ID="rfvStatusId" runat="server" ControlToValidate="radStatus" ErrorMessage="*" Display="Dynamic" />
<asp:Label ID="LabClient" runat="server" Text="Client" />
<br /><asp:DropDownList ID="ddClient" runat="server" />
<asp:RequiredFieldValidator ID="rfvClient" runat="server" ControlToValidate="ddClient" ErrorMessage="*" Display="Dynamic" />
<asp:Label ID="LabTimesZone" runat="server" Text="Times Zone" />
<br /><asp:DropDownList ID="ddTimesZone" runat="server" />
<asp:Label ID="LabLoginEmailAddress" runat="server" Text="Login Email Address" />
<br /><span class="caption">Login Id</span> <asp:TextBox ID="txtLoginId" runat="server" />
<asp:RequiredFieldValidator ID="rfvLoginId" runat="server" ControlToValidate="txtLoginId" ErrorMessage="*" Display="Dynamic" />
<asp:Label ID="LabPassword" runat="server" Text="Password" />
<br /><asp:TextBox ID="txtPassword" runat="server" TextMode="Password" />
<asp:RequiredFieldValidator ID="rfvPassword" runat="server" ControlToValidate="txtPassword" ErrorMessage="*" Display="Dynamic" />
<asp:RegularExpressionValidator ID="revPassword" runat="server" ControlToValidate="txtPassword" ErrorMessage="*" Display="Dynamic" ValidationExpression=".*" />
<asp:Label ID="LabReenterpassword" runat="server" Text="Reenterpassword" />
<br /><span class="caption">Re Password</span> <asp:TextBox ID="txtRePassword" runat="server" TextMode="Password" />
<asp:RequiredFieldValidator ID="rfvRePassword" runat="server" ControlToValidate="txtRePassword" ErrorMessage="*" Display="Dynamic" />
<asp:CompareValidator ID="valComparePassword" runat="server" ControlToValidate="txtRePassword" ControlToCompare="txtPassword" ErrorMessage="Passwords do not match" Display="Dynamic" />
<asp:Button ID="btnSaveMore" runat="server" Text="Save &amp; add more" />
<asp:Button ID="imgSave" runat="server" Text="Save" />
<asp:Button ID="imgupdate" runat="server" Text="Update" />
<asp:Button ID="imgDelete" runat="server" Text="Delete" />
<asp:Button ID="btnCancel" runat="server" Text="Cancel" />
<uc:FormTagB ID="tagFormB" runat="server" />
</ContentTemplate></asp:UpdatePanel>
</ContentTemplate></asp:UpdatePanel>
<uc:FormTagC ID="tagFormC" runat="server" />
<asp:UpdatePanel ID="upSearch" runat="server" UpdateMode="Always"><ContentTemplate>
<br /><span class="caption">Search</span> <asp:TextBox ID="txtSearch" runat="server" />
<asp:Button ID="btnSearch" runat="server" Text="Search" />
<asp:ImageButton ID="btnExcel" runat="server" ImageUrl="~/images/blank.png" AlternateText="Excel" />
<asp:ImageButton ID="btnWord" runat="server" ImageUrl="~/images/blank.png" AlternateText="Word" />
<asp:ImageButton ID="btnPDF" runat="server" ImageUrl="~/images/blank.png" AlternateText="PDF" />
<asp:ImageButton ID="btnCSV" runat="server" ImageUrl="~/images/blank.png" AlternateText="CSV" />
</ContentTemplate></asp:UpdatePanel>
<asp:UpdatePanel ID="upGrid" runat="server" UpdateMode="Always"><ContentTemplate>
<asp:GridView ID="Grd" runat="server" CssClass="grid" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" DataKeyNames="ClientEmployeeId">
  <Columns>
    <asp:BoundField DataField="ClientEmployeeId" HeaderText="Client Employee Id" SortExpression="ClientEmployeeId" Visible="False" />
    <asp:BoundField DataField="FirstName" HeaderText="First Name" SortExpression="FirstName" />
    <asp:BoundField DataField="LastName" HeaderText="Last Name" SortExpression="LastName" />
    <asp:BoundField DataField="EmailAddress" HeaderText="Email Address" SortExpression="EmailAddress" />
    <asp:BoundField DataField="ClientName" HeaderText="Client Name" SortExpression="ClientName" />
    <asp:BoundField DataField="StatusName" HeaderText="Status" SortExpression="StatusName" />
    <asp:CommandField ShowSelectButton="True" SelectText="Edit" ButtonType="Link" />
  </Columns>
</asp:GridView>
<asp:Label ID="lblNoRecordMessage" runat="server" Text="No record found" />
<asp:Button ID="btnback" runat="server" Text="Back" />
<asp:Button ID="btnAdd" runat="server" Text="Add New" />
</ContentTemplate></asp:UpdatePanel>
<uc:FormTagD ID="FormTagD" runat="server" />
</div>
</div>
</form>
</body>
</html>
