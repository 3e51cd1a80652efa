<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="ProjectEmployeeRate.aspx.vb" Inherits="DalmeNex.ProjectEmployeeRate" %>
<%@ Register Assembly="AjaxControlToolkit" Namespace="AjaxControlToolkit" TagPrefix="ajaxToolkit" %>
<%@ Register Src="~/FormTagA.ascx" TagName="FormTagA" TagPrefix="uc" %>
<%@ Register Src="~/FormTagB.ascx" TagName="FormTagB" TagPrefix="uc" %>
<%@ Register Src="~/HeaderTag.ascx" TagName="HeaderTag" TagPrefix="uc" %>
<%@ Register Src="~/LeftMenu.ascx" TagName="LeftMenu" TagPrefix="uc" %>
<%@ Register Src="~/MenuTag.ascx" TagName="MenuTag" TagPrefix="uc" %>
<%@ Register Src="~/NavigationTag.ascx" TagName="NavigationTag" TagPrefix="uc" %>
<%@ Register Src="~/StartTags.ascx" TagName="StartTags" TagPrefix="uc" %>
<!DOCTYPE html>
<html>
<head id="hd" runat="server"><title>Project Employee Rate</title><link href="Styles/site.css" rel="stylesheet" type="text/css" /><script src="Scripts/site.js" type="text/javascript"></script></head>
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
<uc:FormTagA ID="tagFormA" runat="server" />
<br /><span class="caption">Work Type</span>
<asp:DropDownList ID="ddWorkType" runat="server" AutoPostBack="True" />
<asp:DataGrid ID="grdProjectEmployee" runat="server" CssClass="grid" AutoGenerateColumns="False">
  <Columns>
    <asp:TemplateColumn HeaderText="Employee"><ItemTemplate><asp:Label ID="labProjectEmployeeRateDetialId" runat="server" Text='<%# Eval("ProjectEmployeeRateDetailId") %>' style="display:none" /><asp:Label ID="labEmployeeId" runat="server" Text='<%# Eval("EmployeeId") %>' style="display:none" /><asp:Label ID="labEmployeeName" runat="server" Text='<%# ((TTS.ProjectEmployeeRateDetail)Container.DataItem).Employee().FullName %>' /></ItemTemplate></asp:TemplateColumn>
    <asp:TemplateColumn HeaderText="Resources"><ItemTemplate><asp:TextBox ID="txtNumberOfResources" runat="server" Width="40px" /></ItemTemplate></asp:TemplateColumn>
    <asp:TemplateColumn HeaderText="Billing Rate"><ItemTemplate><asp:DropDownList ID="ddBillingRateCurrency" runat="server" /><asp:Label ID="labBillingRateCurrencyId" runat="server" Text='<%# Eval("BillingRateCurrencyId") %>' style="display:none" /><asp:TextBox ID="txtBillingRate" runat="server" Width="70px" Text='<%# Eval("BillingRate") %>' /></ItemTemplate></asp:TemplateColumn>
    <asp:TemplateColumn HeaderText="Employee Rate"><ItemTemplate><asp:DropDownList ID="ddEmployeeRateCurrency" runat="server" /><asp:Label ID="labEmployeeRateCurrencyId" runat="server" Text='<%# Eval("EmployeeRateCurrencyId") %>' style="display:none" /><asp:TextBox ID="txtEmployeeRate" runat="server" Width="70px" Text='<%# Eval("EmployeeRate") %>' /></ItemTemplate></asp:TemplateColumn>
    <asp:TemplateColumn HeaderText="Start Date"><ItemTemplate><asp:TextBox ID="txtStartDate" runat="server" Width="80px" Text='<%# GetDateDisplay((DateTime)Eval("StartDate")) %>' /><asp:Label ID="lblStartDate" runat="server" Text="before project start" ForeColor="Red" Visible="False" /></ItemTemplate></asp:TemplateColumn>
    <asp:TemplateColumn HeaderText="End Date"><ItemTemplate><asp:TextBox ID="txtEndDate" runat="server" Width="80px" Text='<%# GetDateDisplay((DateTime)Eval("EndDate")) %>' /><asp:Label ID="lblEndDate" runat="server" Text="after project due date" ForeColor="Red" Visible="False" /></ItemTemplate></asp:TemplateColumn>
    <asp:TemplateColumn HeaderText="Active"><ItemTemplate><asp:CheckBox ID="chkStatus" runat="server" Checked='<%# Eval("Selected") %>' /></ItemTemplate></asp:TemplateColumn>
    <asp:TemplateColumn HeaderText="Update"><ItemTemplate><asp:CheckBox ID="chckUpdate" runat="server" /></ItemTemplate></asp:TemplateColumn>
    <asp:TemplateColumn HeaderText="History"><ItemTemplate><%# GetHistoryURl((Guid)Eval("EmployeeId")) %></ItemTemplate></asp:TemplateColumn>
  </Columns>
</asp:DataGrid>
<asp:Label ID="lblUpdateMessage" runat="server" Text="Record updated" Visible="False" ForeColor="Red" />
<asp:Button ID="imgupdate" runat="server" Text="Update" />
<asp:LinkButton ID="lbtnHistory" runat="server" Text="Rate history" OnClick="linkbutton_Click" CausesValidation="False" />
<asp:Button ID="btnBack" runat="server" Text="Back" CausesValidation="False" />
<uc:FormTagB ID="tagFormB" runat="server" />
</ContentTemplate></asp:UpdatePanel>
</div>
</div>
</form>
</body>
</html>
