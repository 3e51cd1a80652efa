<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="ErrorPage.aspx.vb" Inherits="DalmeNex.ErrorPage" %>
<!DOCTYPE html>
<html>
<head runat="server">
<title>Error</title>
<link href="Styles/site.css" rel="stylesheet" type="text/css" />
</head>
<body class="standalone">
<form id="form1" runat="server">
<div class="box">
<div class="boxheader">An error occurred</div>
<div class="boxbody">
<p><span class="caption">Source</span><br /><%: strExceptionSource %></p>
<p><span class="caption">Message</span><br /><%: strExceptionMessage %></p>
<p><span class="caption">Description</span></p><pre><%: strExceptionDescription %></pre>
<p><span class="caption">Stack trace</span></p><pre><%: strStackTrace %></pre>
<p><a href="Dashboard.aspx">Dashboard</a> <a href="Login.aspx">Login</a></p>
</div>
</div>
</form>
</body>
</html>
