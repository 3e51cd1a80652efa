<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="ProjectExport.aspx.vb" Inherits="DalmeNex.ProjectExport" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>Project Export</title></head>
<body>
<form id="form1" runat="server">
</form>
</body>
</html>
