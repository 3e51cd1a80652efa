<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="TimesheetPrint.aspx.vb" Inherits="DalmeNex.TimesheetPrint" %>
<%@ Register Assembly="AjaxControlToolkit" Namespace="AjaxControlToolkit" TagPrefix="ajaxToolkit" %>
<%@ Register Src="~/HeaderTag.ascx" TagName="HeaderTag" TagPrefix="uc" %>
<%@ Register Src="~/LeftMenu.ascx" TagName="LeftMenu" TagPrefix="uc" %>
<%@ Register Src="~/MenuTag.ascx" TagName="MenuTag" TagPrefix="uc" %>
<%@ Register Src="~/NavigationTag.ascx" TagName="NavigationTag" TagPrefix="uc" %>
<%@ Register Src="~/StartTags.ascx" TagName="StartTags" TagPrefix="uc" %>
<!DOCTYPE html>
<html>
<head id="hd" runat="server"><title>Timesheet Print</title><link href="Styles/site.css" rel="stylesheet" type="text/css" /><script src="Scripts/site.js" type="text/javascript"></script></head>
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
<asp:Image ID="imgLogo" runat="server" />
<asp:Image ID="img" runat="server" />
<asp:Label ID="labEmployeeName" runat="server" Text="" />
<asp:Label ID="labPeriod" runat="server" Text="" />
<asp:GridView ID="Grd" runat="server" CssClass="grid" AutoGenerateColumns="False" DataKeyNames="TimesheetDetailId">
  <Columns>
    <asp:TemplateField>
      <ItemTemplate><asp:Label ID="LabTimesheetDetailId" runat="server" Text='<%# Eval("TimesheetDetailId") %>' style="display:none" /></ItemTemplate>
    </asp:TemplateField>
    <asp:TemplateField HeaderText="Client">
      <ItemTemplate><asp:Label ID="LabClientName" runat="server" /></ItemTemplate>
    </asp:TemplateField>
    <asp:TemplateField HeaderText="Project">
      <ItemTemplate><asp:Label ID="LabPojectName" runat="server" /></ItemTemplate>
    </asp:TemplateField>
    <asp:TemplateField HeaderText="Task">
      <ItemTemplate><asp:Label ID="LabTaskName" runat="server" /></ItemTemplate>
    </asp:TemplateField>
    <asp:TemplateField HeaderText="Cost Center">
      <ItemTemplate><asp:Label ID="LabCostCenterName" runat="server" /></ItemTemplate>
    </asp:TemplateField>
    <asp:TemplateField HeaderText="Work Type">
      <ItemTemplate><asp:Label ID="LabWorkTypeName" runat="server" /></ItemTemplate>
    </asp:TemplateField>
    <asp:TemplateField HeaderText="Day 1">
      <ItemTemplate>
        <asp:Label ID="LabDay1In" runat="server" /> <asp:Label ID="LabDay1Out" runat="server" />
        <asp:Label ID="LabDay1Hours" runat="server" /> <asp:Label ID="LabDay1Per" runat="server" />
      </ItemTemplate>
    </asp:TemplateField>
    <asp:TemplateField HeaderText="Day 2">
      <ItemTemplate>
        <asp:Label ID="LabDay2In" runat="server" /> <asp:Label ID="LabDay2Out" runat="server" />
        <asp:Label ID="LabDay2Hours" runat="server" /> <asp:Label ID="LabDay2Per" runat="server" />
      </ItemTemplate>
    </asp:TemplateField>
    <asp:TemplateField HeaderText="Day 3">
      <ItemTemplate>
        <asp:Label ID="LabDay3In" runat="server" /> <asp:Label ID="LabDay3Out" runat="server" />
        <asp:Label ID="LabDay3Hours" runat="server" /> <asp:Label ID="LabDay3Per" runat="server" />
      </ItemTemplate>
    </asp:TemplateField>
    <asp:TemplateField HeaderText="Day 4">
      <ItemTemplate>
        <asp:Label ID="LabDay4In" runat="server" /> <asp:Label ID="LabDay4Out" runat="server" />
        <asp:Label ID="LabDay4Hours" runat="server" /> <asp:Label ID="LabDay4Per" runat="server" />
      </ItemTemplate>
    </asp:TemplateField>
    <asp:TemplateField HeaderText="Day 5">
      <ItemTemplate>
        <asp:Label ID="LabDay5In" runat="server" /> <asp:Label ID="LabDay5Out" runat="server" />
        <asp:Label ID="LabDay5Hours" runat="server" /> <asp:Label ID="LabDay5Per" runat="server" />
      </ItemTemplate>
    </asp:TemplateField>
    <asp:TemplateField HeaderText="Day 6">
      <ItemTemplate>
        <asp:Label ID="LabDay6In" runat="server" /> <asp:Label ID="LabDay6Out" runat="server" />
        <asp:Label ID="LabDay6Hours" runat="server" /> <asp:Label ID="LabDay6Per" runat="server" />
      </ItemTemplate>
    </asp:TemplateField>
    <asp:TemplateField HeaderText="Day 7">
      <ItemTemplate>
        <asp:Label ID="LabDay7In" runat="server" /> <asp:Label ID="LabDay7Out" runat="server" />
        <asp:Label ID="LabDay7Hours" runat="server" /> <asp:Label ID="LabDay7Per" runat="server" />
      </ItemTemplate>
    </asp:TemplateField>
    <asp:TemplateField HeaderText="Day 8">
      <ItemTemplate>
        <asp:Label ID="LabDay8In" runat="server" /> <asp:Label ID="LabDay8Out" runat="server" />
        <asp:Label ID="LabDay8Hours" runat="server" /> <asp:Label ID="LabDay8Per" runat="server" />
      </ItemTemplate>
    </asp:TemplateField>
    <asp:TemplateField HeaderText="Day 9">
      <ItemTemplate>
        <asp:Label ID="LabDay9In" runat="server" /> <asp:Label ID="LabDay9Out" runat="server" />
        <asp:Label ID="LabDay9Hours" runat="server" /> <asp:Label ID="LabDay9Per" runat="server" />
      </ItemTemplate>
    </asp:TemplateField>
    <asp:TemplateField HeaderText="Day 10">
      <ItemTemplate>
        <asp:Label ID="LabDay10In" runat="server" /> <asp:Label ID="LabDay10Out" runat="server" />
        <asp:Label ID="LabDay10Hours" runat="server" /> <asp:Label ID="LabDay10Per" runat="server" />
      </ItemTemplate>
    </asp:TemplateField>
    <asp:TemplateField HeaderText="Day 11">
      <ItemTemplate>
        <asp:Label ID="LabDay11In" runat="server" /> <asp:Label ID="LabDay11Out" runat="server" />
        <asp:Label ID="LabDay11Hours" runat="server" /> <asp:Label ID="LabDay11Per" runat="server" />
      </ItemTemplate>
    </asp:TemplateField>
    <asp:TemplateField HeaderText="Day 12">
      <ItemTemplate>
        <asp:Label ID="LabDay12In" runat="server" /> <asp:Label ID="LabDay12Out" runat="server" />
        <asp:Label ID="LabDay12Hours" runat="server" /> <asp:Label ID="LabDay12Per" runat="server" />
      </ItemTemplate>
    </asp:TemplateField>
    <asp:TemplateField HeaderText="Day 13">
      <ItemTemplate>
        <asp:Label ID="LabDay13In" runat="server" /> <asp:Label ID="LabDay13Out" runat="server" />
        <asp:Label ID="LabDay13Hours" runat="server" /> <asp:Label ID="LabDay13Per" runat="server" />
      </ItemTemplate>
    </asp:TemplateField>
    <asp:TemplateField HeaderText="Day 14">
      <ItemTemplate>
        <asp:Label ID="LabDay14In" runat="server" /> <asp:Label ID="LabDay14Out" runat="server" />
        <asp:Label ID="LabDay14Hours" runat="server" /> <asp:Label ID="LabDay14Per" runat="server" />
      </ItemTemplate>
    </asp:TemplateField>
  </Columns>
</asp:GridView>
<asp:Label ID="LabTotalDuration" runat="server" Text="" />
<asp:Label ID="LabTotalHours" runat="server" Text="" />
<asp:GridView ID="grdComments" runat="server" CssClass="grid" AutoGenerateColumns="False">
  <Columns>
    <asp:BoundField DataField="TimesheetDate" HeaderText="Date" DataFormatString="{0:d}" />
    <asp:TemplateField HeaderText="Hours"><ItemTemplate><%# GetTimeFormat(Convert.ToDecimal(Eval("Duration"))) %></ItemTemplate></asp:TemplateField>
    <asp:BoundField DataField="Description" HeaderText="Comments" />
  </Columns>
</asp:GridView>
<asp:Image ID="imgSig" runat="server" />
<asp:Button ID="btnPrint" runat="server" Text="Print" CausesValidation="False" />
<asp:Button ID="btnback" runat="server" Text="Back" CausesValidation="False" />
</div>
</div>
</form>
</body>
</html>
