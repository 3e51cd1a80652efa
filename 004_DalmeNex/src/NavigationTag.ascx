<%@ Control Language="C#" AutoEventWireup="false" CodeBehind="NavigationTag.ascx.vb" Inherits="DalmeNex.NavigationTag" %>
<div class="breadcrumb"><a href="Dashboard.aspx">Home</a> &gt; <asp:Literal ID="litNavigation" runat="server" /></div>
