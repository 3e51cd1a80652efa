<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="AccountExpenseDetailAttachmentDownload.aspx.vb" Inherits="DalmeNex.AccountExpenseDetailAttachmentDownload" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>Expense Attachment Download</title></head>
<body>
<form id="form1" runat="server">
</form>
</body>
</html>
