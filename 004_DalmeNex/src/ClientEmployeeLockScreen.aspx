<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="ClientEmployeeLockScreen.aspx.vb" Inherits="DalmeNex.ClientEmployeeLockScreen" %>
<!DOCTYPE html>
<html>
<head runat="server">
<title>Locked</title>
<link href="Styles/site.css" rel="stylesheet" type="text/css" />
</head>
<body class="standalone">
<form id="form1" runat="server">
<div class="box loginbox"><div class="boxheader">Screen locked</div>
<div class="boxbody"><p><a href="LockScreen.aspx">Unlock</a> <a href="SignOut.aspx">Sign out</a></p></div></div>
</form>
</body>
</html>
