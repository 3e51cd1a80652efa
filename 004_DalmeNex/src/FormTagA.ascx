<%@ Control Language="C#" AutoEventWireup="false" CodeBehind="FormTagA.ascx.vb" Inherits="DalmeNex.FormTagA" %>
<div class="box formbox">
<div class="boxheader"><asp:Label ID="labFormLab" runat="server" /></div>
<div class="boxbody">
