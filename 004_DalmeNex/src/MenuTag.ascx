<%@ Control Language="C#" AutoEventWireup="false" CodeBehind="MenuTag.ascx.vb" Inherits="DalmeNex.MenuTag" %>
<div class="topbar">
  <a class="brand" href="Dashboard.aspx">Timesheets</a>
  <span class="toplinks"><a href="EmployeeProfile.aspx">Profile</a> <a href="ChangePassword.aspx">Change password</a> <a href="LockScreen.aspx">Lock</a> <a href="SignOut.aspx">Sign out</a></span>
</div>
<div class="menubar"><asp:Literal ID="litMenu" runat="server" /></div>
