<%@ Control Language="C#" AutoEventWireup="false" CodeBehind="HeaderTag.ascx.vb" Inherits="DalmeNex.HeaderTag" %>
<h1 class="pageheader"><asp:Label ID="labHeader" runat="server" /></h1>
