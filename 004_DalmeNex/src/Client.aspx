<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="Client.aspx.vb" Inherits="DalmeNex.Client" %>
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
<head id="hd" runat="server"><title>Client</title><link href="Styles/site.css" rel="stylesheet" type="text/css" /><script src="Scripts/site.js" type="text/javascript"></script></head>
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
<br /><asp:TextBox ID="txtID" runat="server" />
<asp:RequiredFieldValidator ID="rfvID" runat="server" ControlToValidate="txtID" ErrorMessage="*" Display="Dynamic" />
<asp:CompareValidator ID="CvID" runat="server" ControlToValidate="txtID" ErrorMessage="*" Display="Dynamic" Operator="DataTypeCheck" Type="String" />
<asp:Label ID="LabID" runat="server" Text="ID already exists" />
<br /><span class="caption">Client Name</span> <asp:TextBox ID="txtClientName" runat="server" />
<asp:RequiredFieldValidator ID="rfvClientName" runat="server" ControlToValidate="txtClientName" ErrorMessage="*" Display="Dynamic" />
<br /><span class="caption">Client Nick</span> <asp:TextBox ID="txtClientNick" runat="server" />
<asp:RequiredFieldValidator ID="rfvClientNick" runat="server" ControlToValidate="txtClientNick" ErrorMessage="*" Display="Dynamic" />
<br /><span class="caption">Email Address</span> <asp:TextBox ID="txtEmailAddress" runat="server" />
<asp:RegularExpressionValidator ID="revEmail" runat="server" ControlToValidate="txtEmailAddress" ErrorMessage="*" Display="Dynamic" ValidationExpression="\w+([-+.']\w+)*@\w+([-.]\w+)*\.\w+([-.]\w+)*" />
<br /><span class="caption">Address1</span> <asp:TextBox ID="txtAddress1" runat="server" />
<br /><span class="caption">Address2</span> <asp:TextBox ID="txtAddress2" runat="server" />
<br /><span class="caption">Country</span> <asp:DropDownList ID="ddCountry" runat="server" />
<br /><span class="caption">State</span> <asp:TextBox ID="txtState" runat="server" />
<br /><span class="caption">Status</span> <asp:RadioButtonList ID="radStatus" runat="server" RepeatDirection="Horizontal" />
<asp:RequiredFieldValidator ID="rfvStatusId" runat="server" ControlToValidate="radStatus" ErrorMessage="*" Display="Dynamic" />
<br /><span class="caption">City</span> <asp:TextBox ID="txtCity" runat="server" />
<br /><span class="caption">Zipcode</span> <asp:TextBox ID="txtZipcode" runat="server" />
<br /><span class="caption">Telephone1</span> <asp:TextBox ID="txtTelephone1" runat="server" />
<br /><span class="caption">Telephone2</span> <asp:TextBox ID="txtTelephone2" runat="server" />
<br /><span class="caption">Fax</span> <asp:TextBox ID="txtFax" runat="server" />
<br /><span class="caption">Billing Rate Currency</span> <asp:DropDownList ID="ddBillingRateCurrency" runat="server" />
<br /><span class="caption">Default Billing Rate</span> <asp:TextBox ID="txtDefaultBillingRate" runat="server" />
<asp:CompareValidator ID="CvDefaultBillingRate" runat="server" ControlToValidate="txtDefaultBillingRate" ErrorMessage="*" Display="Dynamic" Operator="DataTypeCheck" Type="Double" />
<br /><span class="caption">Website</span> <asp:TextBox ID="txtWebsite" runat="server" />
<br /><span class="caption">Description</span> <asp:TextBox ID="txtDescription" runat="server" />
<asp:Button ID="btnSaveMore" runat="server" Text="Save &amp; add more" />
<asp:Button ID="imgSave" runat="server" Text="Save" />
<asp:Button ID="btnWizardSave" runat="server" OnClick="btnWizardSave_Click" Text="Wizard Save" />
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
<asp:GridView ID="Grd" runat="server" CssClass="grid" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" DataKeyNames="ClientId">
  <Columns>
    <asp:BoundField DataField="ClientId" HeaderText="Client Id" SortExpression="ClientId" Visible="False" />
    <asp:BoundField DataField="ID" HeaderText="ID" SortExpression="ID" />
    <asp:BoundField DataField="ClientName" HeaderText="Client Name" SortExpression="ClientName" />
    <asp:BoundField DataField="EmailAddress" HeaderText="Email Address" SortExpression="EmailAddress" />
    <asp:BoundField DataField="Country" HeaderText="Country" SortExpression="Country" />
    <asp:BoundField DataField="Telephone1" HeaderText="Telephone1" SortExpression="Telephone1" />
    <asp:BoundField DataField="StatusName" HeaderText="Status" SortExpression="StatusName" />
    <asp:CommandField ShowSelectButton="True" SelectText="Edit" ButtonType="Link" />
    <asp:HyperLinkField Text="Contacts" DataNavigateUrlFields="ClientId" DataNavigateUrlFormatString="ClientContact.aspx?ClientId={0}" />
    <asp:HyperLinkField Text="Departments" DataNavigateUrlFields="ClientId" DataNavigateUrlFormatString="ClientDepartment.aspx?ClientId={0}" />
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
