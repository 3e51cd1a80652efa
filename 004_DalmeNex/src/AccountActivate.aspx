<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="AccountActivate.aspx.vb" Inherits="DalmeNex.AccountActivate" %>
<!DOCTYPE html>
<html>
<head runat="server">
<title>Renew subscription</title>
<link href="Styles/site.css" rel="stylesheet" type="text/css" />
<script src="Scripts/site.js" type="text/javascript"></script>
</head>
<body class="standalone">
<form id="frmLogin" runat="server">
<ajaxToolkit:ToolkitScriptManager ID="ToolkitScriptManager1" runat="server" />
<asp:Panel ID="panelUpdateProgress" runat="server" CssClass="progress" style="display:none">Please wait ...</asp:Panel>
<asp:UpdateProgress ID="UpdateProg1" runat="server"><ProgressTemplate>Please wait ...</ProgressTemplate></asp:UpdateProgress>
<ajaxToolkit:ModalPopupExtender ID="ModalProgress" runat="server" TargetControlID="panelUpdateProgress" PopupControlID="panelUpdateProgress" BackgroundCssClass="modalBackground" />
<div class="box loginbox">
<div class="boxheader">Renew subscription</div>
<div class="boxbody">
<asp:UpdatePanel ID="Verification" runat="server"><ContentTemplate>
<p><span class="caption">E-mail address</span><br />
<asp:TextBox ID="txtEmailAddress" runat="server" Width="300px" />
<asp:RequiredFieldValidator ID="rfvEmailAddress" runat="server" ControlToValidate="txtEmailAddress" ErrorMessage="*" Display="Dynamic" CssClass="error" ValidationGroup="Verification" />
<asp:RegularExpressionValidator ID="revEmail" runat="server" ControlToValidate="txtEmailAddress" ValidationExpression="\w+([-+.']\w+)*@\w+([-.]\w+)*\.\w+([-.]\w+)*" ErrorMessage="Invalid e-mail address" Display="Dynamic" CssClass="error" ValidationGroup="Verification" />
<asp:Label ID="labLoginCheck" runat="server" CssClass="error" /></p>
<p><span class="caption">Password</span><br />
<asp:TextBox ID="txtPassword" runat="server" TextMode="Password" Width="300px" />
<asp:RequiredFieldValidator ID="rfvPassword" runat="server" ControlToValidate="txtPassword" ErrorMessage="*" Display="Dynamic" CssClass="error" ValidationGroup="Verification" />
<asp:RegularExpressionValidator ID="revPassword" runat="server" ControlToValidate="txtPassword" ValidationExpression="^[\s\S]{1,100}$" ErrorMessage="Invalid password" Display="Dynamic" CssClass="error" ValidationGroup="Verification" /></p>
<p><asp:Label ID="labInvalidLogin" runat="server" CssClass="error" Text="Invalid login" /></p>
<p><asp:Button ID="btnLogin" runat="server" Text="Verify" CssClass="button" OnClick="btnLogin_Click" ValidationGroup="Verification" /> <a href="Login.aspx">Login</a></p>
</ContentTemplate></asp:UpdatePanel>
<asp:UpdatePanel ID="PackagesInfo" runat="server" Visible="false"><ContentTemplate>
<p><span class="caption">Start Date</span><br />
<asp:TextBox ID="txtStartDate" runat="server" />
<ajaxToolkit:CalendarExtender ID="CalendarExtender_StartDate" runat="server" TargetControlID="txtStartDate" />
<asp:RequiredFieldValidator ID="rfvStartDate" runat="server" ControlToValidate="txtStartDate" ErrorMessage="*" Display="Dynamic" CssClass="error" ValidationGroup="Packages" />
<asp:CompareValidator ID="cvStartDate" runat="server" ControlToValidate="txtStartDate" Operator="DataTypeCheck" Type="Date" ErrorMessage="Invalid date" Display="Dynamic" CssClass="error" ValidationGroup="Packages" /></p>
<p><span class="caption">Expiry Date</span><br />
<asp:TextBox ID="txtExpiryDate" runat="server" />
<ajaxToolkit:CalendarExtender ID="CalendarExtender_ExpiryDate" runat="server" TargetControlID="txtExpiryDate" />
<asp:RequiredFieldValidator ID="rfvExpiryDate" runat="server" ControlToValidate="txtExpiryDate" ErrorMessage="*" Display="Dynamic" CssClass="error" ValidationGroup="Packages" />
<asp:CompareValidator ID="cvExpiryDate" runat="server" ControlToValidate="txtExpiryDate" Operator="DataTypeCheck" Type="Date" ErrorMessage="Invalid date" Display="Dynamic" CssClass="error" ValidationGroup="Packages" /></p>
<p><span class="caption">Current number of users</span><br />
<asp:TextBox ID="txtNoOfUsers1" runat="server" ReadOnly="true" />
<asp:RequiredFieldValidator ID="Requiredfieldvalidator1" runat="server" ControlToValidate="txtNoOfUsers1" ErrorMessage="*" Display="Dynamic" CssClass="error" ValidationGroup="Packages" />
<asp:CompareValidator ID="Comparevalidator2" runat="server" ControlToValidate="txtNoOfUsers1" Operator="DataTypeCheck" Type="Integer" ErrorMessage="Numbers only" Display="Dynamic" CssClass="error" ValidationGroup="Packages" /></p>
<p><span class="caption">Monthly package</span><br />
<asp:DropDownList ID="ddMonthlyPackage" runat="server" AutoPostBack="true" OnSelectedIndexChanged="ddMonthlyPackage_SelectedIndexChanged" /></p>
<p><span class="caption">Package</span><br />
<asp:DropDownList ID="ddPackageType" runat="server" AutoPostBack="true" OnSelectedIndexChanged="ddPackageType_SelectedIndexChanged" /></p>
<p><span class="caption">Amount</span><br /><asp:Label ID="labAmount" runat="server" /></p>
<p><span class="caption">Number of users</span><br />
<asp:TextBox ID="txtNoOfUsers" runat="server" AutoPostBack="true" OnTextChanged="txtNoOfUsers_TextChanged" />
<asp:CompareValidator ID="Comparevalidator1" runat="server" ControlToValidate="txtNoOfUsers" Operator="GreaterThan" ValueToCompare="0" Type="Integer" ErrorMessage="More than 0" Display="Dynamic" CssClass="error" ValidationGroup="Packages" />
<asp:RequiredFieldValidator ID="rfvNumberOfUser" runat="server" ControlToValidate="txtNoOfUsers" ErrorMessage="*" Display="Dynamic" CssClass="error" ValidationGroup="Packages" Enabled="false" />
<asp:CompareValidator ID="CvNumberOfUser" runat="server" ControlToValidate="txtNoOfUsers" Operator="DataTypeCheck" Type="Integer" ErrorMessage="Numbers only" Display="Dynamic" CssClass="error" ValidationGroup="Packages" />
<asp:Label ID="LabID" runat="server" CssClass="error" Visible="false" Text="Enter the number of users" /></p>
<p><asp:Button ID="btnUpdate" runat="server" Text="Go to payment" CssClass="button" OnClick="btnUpdate_Click" ValidationGroup="Packages" /></p>
</ContentTemplate></asp:UpdatePanel>
</div>
</div>
</form>
</body>
</html>
