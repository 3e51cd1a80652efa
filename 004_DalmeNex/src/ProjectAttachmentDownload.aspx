<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="ProjectAttachmentDownload.aspx.vb" Inherits="DalmeNex.ProjectAttachmentDownload" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>Project Attachment Download</title></head>
<body>
<form id="form1" runat="server">
</form>
</body>
</html>
