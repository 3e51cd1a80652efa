<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="TaskAttachmentDownload.aspx.vb" Inherits="DalmeNex.TaskAttachmentDownload" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>Task Attachment Download</title></head>
<body>
<form id="form1" runat="server">
</form>
</body>
</html>
