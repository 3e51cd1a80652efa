<%@ Page Language="C#" %>
<!DOCTYPE html>
<html>
<head runat="server">
<title>No access</title>
<link href="Styles/site.css" rel="stylesheet" type="text/css" />
</head>
<body class="standalone">
<div class="box loginbox"><div class="boxheader">No access</div>
<div class="boxbody"><p>You have no access to this page. Ask your administrator for the right.</p>
<p><a href="Dashboard.aspx">Dashboard</a> <a href="SignOut.aspx">Sign out</a></p></div></div>
</body>
</html>
