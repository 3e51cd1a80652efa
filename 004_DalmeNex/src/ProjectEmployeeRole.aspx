<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="ProjectEmployeeRole.aspx.vb" Inherits="DalmeNex.ProjectEmployeeRole" %>
<%@ Register Assembly="AjaxControlToolkit" Namespace="AjaxControlToolkit" TagPrefix="ajaxToolkit" %>
<%@ Register Src="~/FormTagC.ascx" TagName="FormTagC" TagPrefix="uc" %>
<%@ Register Src="~/FormTagD.ascx" TagName="FormTagD" TagPrefix="uc" %>
<%@ Register Src="~/HeaderTag.ascx" TagName="HeaderTag" TagPrefix="uc" %>
<%@ Register Src="~/LeftMenu.ascx" TagName="LeftMenu" TagPrefix="uc" %>
<%@ Register Src="~/MenuTag.ascx" TagName="MenuTag" TagPrefix="uc" %>
<%@ Register Src="~/NavigationTag.ascx" TagName="NavigationTag" TagPrefix="uc" %>
<%@ Register Src="~/StartTags.ascx" TagName="StartTags" TagPrefix="uc" %>
<!DOCTYPE html>
<html>
<head id="hd" runat="server"><title>Project Employee Role</title><link href="Styles/site.css" rel="stylesheet" type="text/css" /><script src="Scripts/site.js" type="text/javascript"></script></head>
<body>
<form id="frm" runat="server">
<ajaxToolkit:ToolkitScriptManager ID="ToolkitScriptManager1" runat="server" />
<asp:Panel ID="panelUpdateProgress" runat="server"></asp:Panel>
<asp:UpdateProgress ID="UpdateProg1" runat="server"><ProgressTemplate></ProgressTemplate></asp:UpdateProgress>
<ajaxToolkit:ModalPopupExtender ID="ModalProgress" runat="server" TargetControlID="panelUpdateProgress" PopupControlID="panelUpdateProgress" />
<uc:StartTags ID="tagStartTags" runat="server" />
<uc:MenuTag ID="tagMenu" runat="server" />
<div class="page">
<uc:LeftMenu ID="tagLeftMenu1" runat="server" />
<div class="content">
<uc:HeaderTag ID="tagHeader" runat="server" />
<uc:NavigationTag ID="tagNavigation" runat="server" />
<asp:UpdatePanel ID="upAdd" runat="server" UpdateMode="Always"><ContentTemplate>
</ContentTemplate></asp:UpdatePanel>
<uc:FormTagC ID="tagFormC" runat="server" />
<asp:DataGrid ID="grdProjectRole" runat="server" CssClass="grid" AutoGenerateColumns="False">
  <Columns>
    <asp:TemplateColumn HeaderText="Project Role"><ItemTemplate><asp:Label ID="labProjectRoleEmployeeId" runat="server" Text='<%# Eval("ProjectRoleEmployeeId") %>' style="display:none" /><asp:Label ID="labProjectRoleId" runat="server" Text='<%# Eval("ProjectRoleId") %>' style="display:none" /><asp:DropDownList ID="ddProjectRole" runat="server" /></ItemTemplate></asp:TemplateColumn>
    <asp:TemplateColumn HeaderText="Employee"><ItemTemplate><asp:Label ID="labEmployeeId" runat="server" Text='<%# Eval("EmployeeId") %>' style="display:none" /><asp:DropDownList ID="ddEmployeeName" runat="server" /></ItemTemplate></asp:TemplateColumn>
    <asp:TemplateColumn HeaderText="Active"><ItemTemplate><asp:CheckBox ID="chkStatus" runat="server" Checked='<%# Eval("Selected") %>' /></ItemTemplate></asp:TemplateColumn>
  </Columns>
</asp:DataGrid>
<asp:Label ID="lblUpdateMessage" runat="server" Text="Record updated" />
<asp:Button ID="imgupdate" runat="server" Text="Update" />
<asp:Button ID="btnBack" runat="server" Text="Back" CausesValidation="False" />
<uc:FormTagD ID="FormTagD" runat="server" />
</div>
</div>
</form>
</body>
</html>
