<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="EmployeePic.aspx.vb" Inherits="DalmeNex.EmployeePic" %>
<%@ Register Src="~/StartTags.ascx" TagName="StartTags" TagPrefix="uc" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>Employee Pic</title></head>
<body>
<form id="form1" runat="server">
<uc:StartTags ID="StartTags" runat="server" />
</form>
</body>
</html>
