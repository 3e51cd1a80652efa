<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="ForgetPasswords.aspx.vb" Inherits="DalmeNex.ForgetPasswords" %>
<!DOCTYPE html>
<html>
<head runat="server">
<title>Forgot password</title>
<link href="Styles/site.css" rel="stylesheet" type="text/css" />
<script src="Scripts/site.js" type="text/javascript"></script>
</head>
<body class="standalone">
<form id="frmLogin" runat="server">
<div class="box loginbox">
<div class="boxheader">Forgot password</div>
<div class="boxbody">
<p><span class="caption">E-mail address</span><br />
<asp:TextBox ID="txtEmailAddress" runat="server" Width="300px" />
<asp:RequiredFieldValidator ID="rfvEmailAddress" runat="server" ControlToValidate="txtEmailAddress" ErrorMessage="*" Display="Dynamic" CssClass="error" />
<asp:RegularExpressionValidator ID="revEmail" runat="server" ControlToValidate="txtEmailAddress" ValidationExpression="\w+([-+.']\w+)*@\w+([-.]\w+)*\.\w+([-.]\w+)*" ErrorMessage="Invalid e-mail address" Display="Dynamic" CssClass="error" />
<asp:Label ID="labLoginCheck" runat="server" CssClass="error" /></p>
<p><asp:Label ID="labsuccess" runat="server" CssClass="success" Text="Your password has been sent to your e-mail address." />
<asp:Label ID="labInvalidLogin" runat="server" CssClass="error" Text="No active employee has this e-mail address." /></p>
<p><asp:Button ID="btnLogin" runat="server" Text="Send password" CssClass="button" />
<asp:Button ID="btnback" runat="server" Text="Back" CssClass="button" CausesValidation="false" /></p>
<div id="dialogue" class="dialogue" style="display:none">Your password has been sent to your e-mail address. <a href="Login.aspx">Login</a></div>
<asp:Label ID="lblJavaScript" runat="server" />
</div>
</div>
</form>
</body>
</html>
