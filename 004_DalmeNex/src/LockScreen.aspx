<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="LockScreen.aspx.vb" Inherits="DalmeNex.LockScreen" %>
<!DOCTYPE html>
<html>
<head runat="server">
<title>Locked</title>
<link href="Styles/site.css" rel="stylesheet" type="text/css" />
<script src="Scripts/site.js" type="text/javascript"></script>
</head>
<body class="standalone">
<div class="box loginbox">
<div class="boxheader">Screen locked</div>
<div class="boxbody">
<p><asp:Image ID="imgPic" runat="server" Width="80px" AlternateText="" /></p>
<p class="fullname"><%: strFullName %></p>
<form id="frmLogin" runat="server">
<p><span class="caption">Password</span><br />
<asp:TextBox ID="txtPassword" runat="server" TextMode="Password" Width="300px" />
<asp:RequiredFieldValidator ID="rfvPassword" runat="server" ControlToValidate="txtPassword" ErrorMessage="*" Display="Dynamic" CssClass="error" />
<asp:RegularExpressionValidator ID="revPassword" runat="server" ControlToValidate="txtPassword" ValidationExpression="^[\s\S]{1,100}$" ErrorMessage="Invalid password" Display="Dynamic" CssClass="error" /></p>
<p><asp:Label ID="labInvalidLogin" runat="server" CssClass="error" Text="Invalid password" /></p>
<p><asp:Button ID="btnLogin" runat="server" Text="Unlock" CssClass="button" /> <a href="SignOut.aspx">Sign out</a></p>
</form>
</div>
</div>
</body>
</html>
