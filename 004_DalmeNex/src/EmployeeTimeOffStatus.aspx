<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="EmployeeTimeOffStatus.aspx.vb" Inherits="DalmeNex.EmployeeTimeOffStatus" %>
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
<head id="hd" runat="server"><title>Employee Time Off Status</title><link href="Styles/site.css" rel="stylesheet" type="text/css" /><script src="Scripts/site.js" type="text/javascript"></script></head>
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
<uc:FormTagC ID="FormTagC1" runat="server" />
<asp:UpdatePanel ID="UpdatePanel2" runat="server" UpdateMode="Always"><ContentTemplate>
<asp:GridView ID="grdEmployeeTimeOffStatus" runat="server" CssClass="grid" AutoGenerateColumns="False" DataKeyNames="EmployeeTimeOffStatusId">
  <Columns>
    <asp:BoundField DataField="EmployeeTimeOffStatusId" HeaderText="Employee Time Off Status Id" Visible="False" />
    <asp:BoundField DataField="TimeOffTypeName" HeaderText="Time Off Type Name" />
    <asp:BoundField DataField="Earned" HeaderText="Earned" />
    <asp:BoundField DataField="Consumed" HeaderText="Consumed" />
    <asp:BoundField DataField="Available" HeaderText="Available" />
    <asp:BoundField DataField="CarryForward" HeaderText="Carry Forward" />
    <asp:BoundField DataField="LastEarnedDate" HeaderText="Last Earned Date" />
    <asp:BoundField DataField="LastResetDate" HeaderText="Last Reset Date" />
  </Columns>
</asp:GridView>
<asp:Label ID="lblNoRecordMessageStatus" runat="server" Text="" Visible="False" ForeColor="Red" />
<asp:Button ID="btnback" runat="server" Text="Back" CausesValidation="False" />
<asp:Button ID="btnResetPolicy" runat="server" Text="Reset Policy" CausesValidation="False" />
</ContentTemplate></asp:UpdatePanel>
<uc:FormTagD ID="FormTagD1" runat="server" />
</div>
</div>
</form>
</body>
</html>
