<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="Login.aspx.vb" Inherits="DalmeNex.Login" %>
<!DOCTYPE html>
<html>
<head runat="server">
<title>Login</title>
<link href="Styles/site.css" rel="stylesheet" type="text/css" />
<script src="Scripts/site.js" type="text/javascript"></script>
</head>
<body class="standalone">
<form id="frmLogin" runat="server">
<div class="box loginbox">
<div class="boxheader">Login</div>
<div class="boxbody">
<asp:Panel ID="pActivation" runat="server" Visible="false">
<p><span class="caption">Activation Key</span><br />
<asp:TextBox ID="txtActivationKey" runat="server" Width="300px" />
<asp:RequiredFieldValidator ID="rfvActivationKey" runat="server" ControlToValidate="txtActivationKey" ErrorMessage="*" Display="Dynamic" CssClass="error" />
<asp:RegularExpressionValidator ID="Regularexpressionvalidator1" runat="server" ControlToValidate="txtActivationKey" ValidationExpression="^\S{1,500}$" ErrorMessage="Invalid key" Display="Dynamic" CssClass="error" /></p>
<p><asp:HyperLink ID="Label1" runat="server" NavigateUrl="https://www.bravetra.example" Target="_blank">Get an activation key</asp:HyperLink></p>
</asp:Panel>
<p><span class="caption">E-mail address</span><br />
<asp:TextBox ID="txtEmailAddress" runat="server" Width="300px" />
<asp:RequiredFieldValidator ID="rfvEmailAddress" runat="server" ControlToValidate="txtEmailAddress" ErrorMessage="*" Display="Dynamic" CssClass="error" />
<asp:RegularExpressionValidator ID="revEmail" runat="server" ControlToValidate="txtEmailAddress" ValidationExpression="\w+([-+.']\w+)*@\w+([-.]\w+)*\.\w+([-.]\w+)*" ErrorMessage="Invalid e-mail address" Display="Dynamic" CssClass="error" />
<asp:Label ID="labLoginCheck" runat="server" CssClass="error" /></p>
<p><span class="caption">Password</span><br />
<asp:TextBox ID="txtPassword" runat="server" TextMode="Password" Width="300px" />
<asp:RequiredFieldValidator ID="rfvPassword" runat="server" ControlToValidate="txtPassword" ErrorMessage="*" Display="Dynamic" CssClass="error" />
<asp:RegularExpressionValidator ID="revPassword" runat="server" ControlToValidate="txtPassword" ValidationExpression="^[\s\S]{1,100}$" ErrorMessage="Invalid password" Display="Dynamic" CssClass="error" /></p>
<p><asp:Label ID="labInvalidLogin" runat="server" CssClass="error" Text="Invalid login" /></p>
<p><asp:Label ID="labExpireAccount" runat="server" CssClass="error" /></p>
<p><asp:RadioButtonList ID="radType" runat="server" RepeatDirection="Horizontal" /></p>
<p><asp:Button ID="btnLogin" runat="server" Text="Login" CssClass="button" />
<a href="ForgetPasswords.aspx">Forgot password?</a> <a href="AccountActivate.aspx">Renew subscription</a></p>
</div>
</div>
</form>
</body>
</html>
