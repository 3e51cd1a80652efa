<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="TimeOffPolicies.aspx.vb" Inherits="DalmeNex.TimeOffPolicies" %>
<%@ Register Assembly="AjaxControlToolkit" Namespace="AjaxControlToolkit" TagPrefix="ajaxToolkit" %>
<%@ Register Src="~/FormTagA.ascx" TagName="FormTagA" TagPrefix="uc" %>
<%@ Register Src="~/FormTagB.ascx" TagName="FormTagB" TagPrefix="uc" %>
<%@ Register Src="~/FormTagC.ascx" TagName="FormTagC" TagPrefix="uc" %>
<%@ Register Src="~/FormTagD.ascx" TagName="FormTagD" TagPrefix="uc" %>
<%@ Register Src="~/HeaderTag.ascx" TagName="HeaderTag" TagPrefix="uc" %>
<%@ Register Src="~/LeftMenu.ascx" TagName="LeftMenu" TagPrefix="uc" %>
<%@ Register Src="~/MenuTag.ascx" TagName="MenuTag" TagPrefix="uc" %>
<%@ Register Src="~/NavigationTag.ascx" TagName="NavigationTag" TagPrefix="uc" %>
<%@ Register Src="~/StartTags.ascx" TagName="StartTags" TagPrefix="uc" %>
<!DOCTYPE html>
<html>
<head id="hd" runat="server"><title>Time Off Policies</title><link href="Styles/site.css" rel="stylesheet" type="text/css" /><script src="Scripts/site.js" type="text/javascript"></script></head>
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
<asp:UpdatePanel ID="upAddIn" runat="server" UpdateMode="Always"><ContentTemplate>
<uc:FormTagA ID="tagFormA" runat="server" />
<br /><span class="caption">Time Off Policy</span>
<asp:TextBox ID="txtTimeOffPolicy" runat="server" />
<asp:RequiredFieldValidator ID="RequiredFieldValidator2" runat="server" ControlToValidate="txtTimeOffPolicy" ErrorMessage="*" Display="Dynamic" />
<br /><span class="caption">Status</span>
<asp:RadioButtonList ID="radStatus" runat="server" RepeatDirection="Horizontal" />
<asp:DataGrid ID="grdTimeOffType" runat="server" CssClass="grid" AutoGenerateColumns="False">
  <Columns>
    <asp:TemplateColumn HeaderText="Time Off Type"><ItemTemplate><asp:Label ID="labTimeOffPolicyDetialId" runat="server" Text='<%# Eval("TimeOffPolicyDetialId") %>' style="display:none" /><asp:Label ID="labTimeOffTypeId" runat="server" Text='<%# Eval("TimeOffTypeId") %>' style="display:none" /></ItemTemplate></asp:TemplateColumn>
    <asp:TemplateColumn HeaderText="Effective Date"><ItemTemplate><asp:TextBox ID="txtEffectiveDate" runat="server" Width="80px" Text='<%# GetDateDisplay((DateTime)Eval("EffectiveDate")) %>' /></ItemTemplate></asp:TemplateColumn>
    <asp:TemplateColumn HeaderText="Initial Hours"><ItemTemplate><asp:TextBox ID="txtInitialSetToHours" runat="server" Width="50px" Text='<%# Eval("InitialSetToHours") %>' /></ItemTemplate></asp:TemplateColumn>
    <asp:TemplateColumn HeaderText="Earn Hours"><ItemTemplate><asp:TextBox ID="txtEarnHours" runat="server" Width="50px" Text='<%# Eval("EarnHours") %>' /></ItemTemplate></asp:TemplateColumn>
    <asp:TemplateColumn HeaderText="Earn Period"><ItemTemplate><asp:DropDownList ID="ddEarnPeriod" runat="server" /><asp:Label ID="labEarnPeriodId" runat="server" Text='<%# Eval("EarnPeriodId") %>' style="display:none" /></ItemTemplate></asp:TemplateColumn>
    <asp:TemplateColumn HeaderText="Reset At"><ItemTemplate><asp:DropDownList ID="ddResetAt" runat="server" /><asp:Label ID="labResetAtId" runat="server" Text='<%# Eval("ResetAtId") %>' style="display:none" /></ItemTemplate></asp:TemplateColumn>
    <asp:TemplateColumn HeaderText="Reset Hours"><ItemTemplate><asp:TextBox ID="txtResetHours" runat="server" Width="50px" Text='<%# Eval("ResetHours") %>' /></ItemTemplate></asp:TemplateColumn>
    <asp:TemplateColumn HeaderText="Max Available"><ItemTemplate><asp:TextBox ID="txtMaximumAvailableHour" runat="server" Width="50px" Text='<%# Eval("MaximumAvailableHour") %>' /></ItemTemplate></asp:TemplateColumn>
    <asp:TemplateColumn HeaderText="Active"><ItemTemplate><asp:CheckBox ID="chkStatus" runat="server" Checked='<%# ((Guid)Eval("StatusId")).ToString() == "ac0122d5-3eb2-4d37-adc4-ec6210805968" %>' /></ItemTemplate></asp:TemplateColumn>
  </Columns>
</asp:DataGrid>
<asp:Button ID="btnSaveMore" runat="server" Text="Save &amp; add more" />
<asp:Button ID="imgSave" runat="server" Text="Save" />
<asp:Button ID="imgupdate" runat="server" Text="Update" />
<asp:Button ID="imgDelete" runat="server" Text="Delete" CausesValidation="False" />
<asp:Button ID="btnCancel" runat="server" Text="Cancel" CausesValidation="False" />
<uc:FormTagB ID="tagFormB" runat="server" />
</ContentTemplate></asp:UpdatePanel>
</ContentTemplate></asp:UpdatePanel>
<uc:FormTagC ID="tagFormC" runat="server" />
<asp:UpdatePanel ID="upSearch" runat="server" UpdateMode="Always"><ContentTemplate>
<asp:TextBox ID="txtSearch" runat="server" />
<asp:Button ID="btnSearch" runat="server" Text="Search" CausesValidation="False" />
<asp:ImageButton ID="btnExcel" runat="server" ImageUrl="~/images/blank.png" AlternateText="Excel" CausesValidation="False" />
<asp:ImageButton ID="btnWord" runat="server" ImageUrl="~/images/blank.png" AlternateText="Word" CausesValidation="False" />
<asp:ImageButton ID="btnPDF" runat="server" ImageUrl="~/images/blank.png" AlternateText="PDF" CausesValidation="False" />
<asp:ImageButton ID="btnCSV" runat="server" ImageUrl="~/images/blank.png" AlternateText="CSV" CausesValidation="False" />
</ContentTemplate></asp:UpdatePanel>
<asp:UpdatePanel ID="upGrid" runat="server" UpdateMode="Always"><ContentTemplate>
<asp:GridView ID="Grd" runat="server" CssClass="grid" AllowPaging="True" AllowSorting="True" AutoGenerateColumns="False" DataKeyNames="TimeOffPolicyId">
  <Columns>
    <asp:BoundField DataField="TimeOffPolicyId" HeaderText="Time Off Policy Id" SortExpression="TimeOffPolicyId" Visible="False" />
    <asp:BoundField DataField="Name" HeaderText="Name" SortExpression="Name" />
    <asp:BoundField DataField="StatusName" HeaderText="Status" SortExpression="StatusName" />
    <asp:CommandField ShowSelectButton="True" SelectText="Edit" ButtonType="Link" />
  </Columns>
</asp:GridView>
<asp:Label ID="lblNoRecordMessage" runat="server" Text="" Visible="False" ForeColor="Red" />
<asp:Button ID="btnback" runat="server" Text="Back" CausesValidation="False" />
<asp:Button ID="btnAdd" runat="server" Text="Add New" CausesValidation="False" />
</ContentTemplate></asp:UpdatePanel>
<uc:FormTagD ID="FormTagD" runat="server" />
</div>
</div>
</form>
</body>
</html>
