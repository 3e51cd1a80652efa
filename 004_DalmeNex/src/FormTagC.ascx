<%@ Control Language="C#" AutoEventWireup="false" CodeBehind="FormTagC.ascx.vb" Inherits="DalmeNex.FormTagC" %>
<div class="box listbox">
<div class="boxheader"><asp:Label ID="labFormLab" runat="server" /></div>
<div class="boxbody">
