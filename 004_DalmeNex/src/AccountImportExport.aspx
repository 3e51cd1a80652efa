<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="AccountImportExport.aspx.vb" Inherits="DalmeNex.AccountImportExport" %>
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
<head id="hd" runat="server"><title>Account Import Export</title><link href="Styles/site.css" rel="stylesheet" type="text/css" /><script src="Scripts/site.js" type="text/javascript"></script></head>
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
<uc:FormTagA ID="tagFormA" runat="server" />
<asp:UpdatePanel ID="upAdd" runat="server" UpdateMode="Always"><ContentTemplate>
<asp:Label ID="labImportExport" runat="server" Text="Import / Export" />
<asp:RadioButtonList ID="radImportExport" runat="server" AutoPostBack="True" OnSelectedIndexChanged="radImportExport_SelectedIndexChanged" RepeatDirection="Horizontal">
  <asp:ListItem Value="Import" Text="Import" />
  <asp:ListItem Value="Export" Text="Export" Selected="True" />
</asp:RadioButtonList>
<br /><asp:Label ID="labFileType" runat="server" Text="File Type" />
<asp:RadioButtonList ID="radFileType" runat="server" AutoPostBack="True" OnSelectedIndexChanged="radFileType_SelectedIndexChanged" RepeatDirection="Horizontal" />
<br /><asp:Label ID="LabDataSource" runat="server" Text="Data Source" />
<asp:DropDownList ID="ddDataSource" runat="server" AutoPostBack="True" OnSelectedIndexChanged="ddDataSource_SelectedIndexChanged" />
</ContentTemplate></asp:UpdatePanel>
<asp:UpdatePanel ID="PanelProject" runat="server" UpdateMode="Always"><ContentTemplate>
<br /><asp:Label ID="LabProject" runat="server" Text="Project" />
<asp:DropDownList ID="ddProject" runat="server" />
</ContentTemplate></asp:UpdatePanel>
<asp:UpdatePanel ID="PanelEmployee" runat="server" UpdateMode="Always"><ContentTemplate>
<br /><asp:Label ID="LabStartDate" runat="server" Text="Start Date" />
<asp:TextBox ID="txtStartDate" runat="server" />
<ajaxToolkit:CalendarExtender ID="CalendarExtender_StartDate" runat="server" TargetControlID="txtStartDate" />
<asp:CompareValidator ID="cvStartDate" runat="server" ControlToValidate="txtStartDate" ErrorMessage="*" Display="Dynamic" Operator="DataTypeCheck" Type="Date" />
<asp:RequiredFieldValidator ID="rfvStartDate" runat="server" ControlToValidate="txtStartDate" ErrorMessage="*" Display="Dynamic" />
<br /><asp:Label ID="LabDueDate" runat="server" Text="End Date" />
<asp:TextBox ID="txtDueDate" runat="server" />
<ajaxToolkit:CalendarExtender ID="CalendarExtender_DueDate" runat="server" TargetControlID="txtDueDate" />
<asp:CompareValidator ID="Comparevalidator1" runat="server" ControlToValidate="txtDueDate" ControlToCompare="txtStartDate" Operator="GreaterThanEqual" Type="Date" ErrorMessage="End date must not be before start date" Display="Dynamic" />
<asp:RequiredFieldValidator ID="Requiredfieldvalidator_txtDueDate" runat="server" ControlToValidate="txtDueDate" ErrorMessage="*" Display="Dynamic" />
<br /><asp:Label ID="LabEmployee" runat="server" Text="Employee" />
<asp:DropDownList ID="ddEmployee" runat="server" />
</ContentTemplate></asp:UpdatePanel>
<asp:UpdatePanel ID="PanelApproval" runat="server" UpdateMode="Always"><ContentTemplate>
<br /><asp:Label ID="LabBillingType" runat="server" Text="Billing Type" />
<asp:RadioButtonList ID="radBillingType" runat="server" RepeatDirection="Horizontal">
  <asp:ListItem Value="Both" Text="Both" Selected="True" />
  <asp:ListItem Value="Billable" Text="Billable" />
  <asp:ListItem Value="NonBillable" Text="Non Billable" />
</asp:RadioButtonList>
<br /><asp:Label ID="LabBillingType1" runat="server" Text="Approval Type" />
<asp:RadioButtonList ID="radApprovalType" runat="server" RepeatDirection="Horizontal">
  <asp:ListItem Value="Both" Text="Both" Selected="True" />
  <asp:ListItem Value="Approved" Text="Approved" />
  <asp:ListItem Value="NotApproved" Text="Not Approved" />
</asp:RadioButtonList>
</ContentTemplate></asp:UpdatePanel>
<asp:UpdatePanel ID="PanelUploadFile" runat="server" UpdateMode="Always"><ContentTemplate>
<br /><asp:Label ID="Labmppfile" runat="server" Text="MS Project file" />
<asp:FileUpload ID="FileUpload" runat="server" />
<asp:RegularExpressionValidator ID="valUpTest" runat="server" ControlToValidate="FileUpload" ErrorMessage="Choose a .mpp file" Display="Dynamic" ValidationExpression="^.*\.(mpp|MPP|mpx|MPX|xml|XML)$" />
</ContentTemplate></asp:UpdatePanel>
<asp:UpdatePanel ID="PanelImportFileForQuickBook" runat="server" UpdateMode="Always"><ContentTemplate>
<br /><asp:Label ID="LabExcelfile" runat="server" Text="Excel file" />
<asp:FileUpload ID="FileUpload1" runat="server" />
<asp:RegularExpressionValidator ID="RegularExpressionValidator1" runat="server" ControlToValidate="FileUpload1" ErrorMessage="Choose an Excel file" Display="Dynamic" ValidationExpression="^.*\.(xls|xlsx|XLS|XLSX)$" />
</ContentTemplate></asp:UpdatePanel>
<asp:UpdatePanel ID="PanelImportFileForCSV" runat="server" UpdateMode="Always"><ContentTemplate>
<br /><asp:Label ID="LabCSVFile" runat="server" Text="CSV file" />
<asp:FileUpload ID="FileUpload2" runat="server" />
<asp:RegularExpressionValidator ID="RegularExpressionValidator2" runat="server" ControlToValidate="FileUpload2" ErrorMessage="Choose a .csv file" Display="Dynamic" ValidationExpression="^.*\.(csv|CSV)$" />
</ContentTemplate></asp:UpdatePanel>
<br /><asp:Button ID="btnProceed" runat="server" OnClick="btnProceed_Click" Text="Proceed" />
<asp:Label ID="LabUpdate" runat="server" Text="Done" Visible="False" />
<uc:FormTagB ID="tagFormB" runat="server" />
</div>
</div>
</form>
</body>
</html>
