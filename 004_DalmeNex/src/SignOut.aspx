<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="SignOut.aspx.vb" Inherits="DalmeNex.SignOut" %>
<!DOCTYPE html>
<html>
<head runat="server">
<title>Sign out</title>
</head>
<body>
<form id="form1" runat="server">
<p><a href="Login.aspx">Login</a></p>
</form>
</body>
</html>
