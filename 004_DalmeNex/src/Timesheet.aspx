<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="Timesheet.aspx.vb" Inherits="DalmeNex.Timesheet" %>
<%@ Register Assembly="AjaxControlToolkit" Namespace="AjaxControlToolkit" TagPrefix="ajaxToolkit" %>
<%@ Register Src="~/HeaderTag.ascx" TagName="HeaderTag" TagPrefix="uc" %>
<%@ Register Src="~/LeftMenu.ascx" TagName="LeftMenu" TagPrefix="uc" %>
<%@ Register Src="~/MenuTag.ascx" TagName="MenuTag" TagPrefix="uc" %>
<%@ Register Src="~/NavigationTag.ascx" TagName="NavigationTag" TagPrefix="uc" %>
<%@ Register Src="~/StartTags.ascx" TagName="StartTags" TagPrefix="uc" %>
<!DOCTYPE html>
<html>
<head id="hd" runat="server"><title>Timesheet</title><link href="Styles/site.css" rel="stylesheet" type="text/css" /><script src="Scripts/site.js" type="text/javascript"></script><script type="text/javascript" src="Scripts/timesheet.js"></script></head>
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
<asp:Button ID="btnDayView" runat="server" Text="Day View" CausesValidation="False" />
<asp:Button ID="btnPeriods" runat="server" Text="Periods" CausesValidation="False" />
<asp:Button ID="btnSave" runat="server" Text="Save" />
<asp:Button ID="btnSubmit" runat="server" Text="Submit" />
<asp:Button ID="btnUnSubmit" runat="server" Text="Unsubmit" CausesValidation="False" />
<asp:Button ID="btnStartTimer" runat="server" Text="Start Timer" />
<asp:Button ID="btnAudit" runat="server" Text="Audit" CausesValidation="False" />
<asp:HyperLink ID="HLPreferences" runat="server" Text="Preferences" />
<br /><span class="caption">Employee</span>
<asp:DropDownList ID="ddEmployee" runat="server" AutoPostBack="True" />
<asp:RequiredFieldValidator ID="rfvEmployee" runat="server" ControlToValidate="ddEmployee" ErrorMessage="*" Display="Dynamic" />
<asp:ImageButton ID="imgPrev" runat="server" ImageUrl="~/images/blank.png" AlternateText="Prev" CausesValidation="False" />
<asp:Label ID="labDate" runat="server" Text="" />
<asp:ImageButton ID="imgNext" runat="server" ImageUrl="~/images/blank.png" AlternateText="Next" CausesValidation="False" />
<br /><span class="caption">Time Entry Date</span>
<asp:TextBox ID="txtTimeEntryDate" runat="server" />
<ajaxToolkit:CalendarExtender ID="CalendarExtender_TimeEntryDate" runat="server" TargetControlID="txtTimeEntryDate" />
<asp:RequiredFieldValidator ID="rfvTimeEntryDate" runat="server" ControlToValidate="txtTimeEntryDate" ErrorMessage="*" Display="Dynamic" />
<asp:CompareValidator ID="cvTimeEntryDate" runat="server" ControlToValidate="txtTimeEntryDate" ErrorMessage="*" Display="Dynamic" Operator="DataTypeCheck" Type="Date" />
<br /><span class="caption">Timesheet Status</span>
<asp:DropDownList ID="ddTimesheetStatus" runat="server" />
<br /><span class="caption">Total Hours</span>
<asp:TextBox ID="txtTotalHours" runat="server" />
<br /><span class="caption">Description</span>
<asp:TextBox ID="txtDescription" runat="server" />
</ContentTemplate></asp:UpdatePanel>
<asp:UpdatePanel ID="upGrid" runat="server" UpdateMode="Always"><ContentTemplate>
<asp:ImageButton ID="btnAddRow" runat="server" ImageUrl="~/images/blank.png" AlternateText="Add Row" CausesValidation="False" />
<asp:GridView ID="Grd" runat="server" CssClass="grid" AutoGenerateColumns="False" DataKeyNames="TimesheetDetailId">
  <Columns>
    <asp:TemplateField HeaderText="Client">
      <ItemTemplate><asp:DropDownList ID="ddClient" runat="server" AutoPostBack="True" OnSelectedIndexChanged="ddClient_SelectedIndexChanged" /></ItemTemplate>
    </asp:TemplateField>
    <asp:TemplateField HeaderText="Project">
      <ItemTemplate><asp:DropDownList ID="ddProject" runat="server" AutoPostBack="True" OnSelectedIndexChanged="ddProject_SelectedIndexChanged" /><asp:Label ID="labddProject" runat="server" Text="*" ForeColor="Red" Visible="False" /></ItemTemplate>
    </asp:TemplateField>
    <asp:TemplateField HeaderText="Task">
      <ItemTemplate><asp:DropDownList ID="ddTask" runat="server" /><asp:Label ID="labddTask" runat="server" Text="*" ForeColor="Red" Visible="False" /><asp:DropDownList ID="ddTimeOff" runat="server" Visible="False" /></ItemTemplate>
    </asp:TemplateField>
    <asp:TemplateField HeaderText="Cost Center">
      <ItemTemplate><asp:DropDownList ID="ddCostCenter" runat="server" /></ItemTemplate>
    </asp:TemplateField>
    <asp:TemplateField HeaderText="Work Type">
      <ItemTemplate><asp:DropDownList ID="ddWorkType" runat="server" /></ItemTemplate>
    </asp:TemplateField>
    <asp:TemplateField HeaderText="Day 1">
      <ItemTemplate>
        <asp:TextBox ID="txtDay1In" runat="server" Width="45px" ToolTip="In" />
        <ajaxToolkit:MaskedEditExtender ID="MEE_txtDay1In" runat="server" TargetControlID="txtDay1In" Mask="99:99" MaskType="Time" />
        <asp:RegularExpressionValidator ID="rev_txtDay1In" runat="server" ControlToValidate="txtDay1In" ValidationExpression="^(([01]?[0-9]|2[0-3]):[0-5][0-9]|__:__)$" ErrorMessage="hh:mm" Display="Dynamic" />
        <asp:TextBox ID="txtDay1Out" runat="server" Width="45px" ToolTip="Out" />
        <ajaxToolkit:MaskedEditExtender ID="MEE_txtDay1Out" runat="server" TargetControlID="txtDay1Out" Mask="99:99" MaskType="Time" />
        <asp:RegularExpressionValidator ID="rev_txtDay1Out" runat="server" ControlToValidate="txtDay1Out" ValidationExpression="^(([01]?[0-9]|2[0-3]):[0-5][0-9]|__:__)$" ErrorMessage="hh:mm" Display="Dynamic" />
        <asp:TextBox ID="txtDay1Hours" runat="server" Width="45px" CssClass="hours" ToolTip="Hours (hh:mm)" Text="__:__" />
        <asp:TextBox ID="txtDay1Per" runat="server" Width="35px" ToolTip="% completed" />
        <asp:RangeValidator ID="rv_txtDay1Per" runat="server" ControlToValidate="txtDay1Per" Type="Double" MinimumValue="0" MaximumValue="100" ErrorMessage="0-100" Display="Dynamic" />
        <asp:TextBox ID="txtDescription1" runat="server" Width="90px" ToolTip="Description" />
        <asp:HiddenField ID="HF1" runat="server" />
        <asp:HyperLink ID="HP1" runat="server" Text="Map" Enabled="False" />
      </ItemTemplate>
    </asp:TemplateField>
    <asp:TemplateField HeaderText="Day 2">
      <ItemTemplate>
        <asp:TextBox ID="txtDay2In" runat="server" Width="45px" ToolTip="In" />
        <ajaxToolkit:MaskedEditExtender ID="MEE_txtDay2In" runat="server" TargetControlID="txtDay2In" Mask="99:99" MaskType="Time" />
        <asp:RegularExpressionValidator ID="rev_txtDay2In" runat="server" ControlToValidate="txtDay2In" ValidationExpression="^(([01]?[0-9]|2[0-3]):[0-5][0-9]|__:__)$" ErrorMessage="hh:mm" Display="Dynamic" />
        <asp:TextBox ID="txtDay2Out" runat="server" Width="45px" ToolTip="Out" />
        <ajaxToolkit:MaskedEditExtender ID="MEE_txtDay2Out" runat="server" TargetControlID="txtDay2Out" Mask="99:99" MaskType="Time" />
        <asp:RegularExpressionValidator ID="rev_txtDay2Out" runat="server" ControlToValidate="txtDay2Out" ValidationExpression="^(([01]?[0-9]|2[0-3]):[0-5][0-9]|__:__)$" ErrorMessage="hh:mm" Display="Dynamic" />
        <asp:TextBox ID="txtDay2Hours" runat="server" Width="45px" CssClass="hours" ToolTip="Hours (hh:mm)" Text="__:__" />
        <asp:TextBox ID="txtDay2Per" runat="server" Width="35px" ToolTip="% completed" />
        <asp:RangeValidator ID="rv_txtDay2Per" runat="server" ControlToValidate="txtDay2Per" Type="Double" MinimumValue="0" MaximumValue="100" ErrorMessage="0-100" Display="Dynamic" />
        <asp:TextBox ID="txtDescription2" runat="server" Width="90px" ToolTip="Description" />
        <asp:HiddenField ID="HF2" runat="server" />
        <asp:HyperLink ID="HP2" runat="server" Text="Map" Enabled="False" />
      </ItemTemplate>
    </asp:TemplateField>
    <asp:TemplateField HeaderText="Day 3">
      <ItemTemplate>
        <asp:TextBox ID="txtDay3In" runat="server" Width="45px" ToolTip="In" />
        <ajaxToolkit:MaskedEditExtender ID="MEE_txtDay3In" runat="server" TargetControlID="txtDay3In" Mask="99:99" MaskType="Time" />
        <asp:RegularExpressionValidator ID="rev_txtDay3In" runat="server" ControlToValidate="txtDay3In" ValidationExpression="^(([01]?[0-9]|2[0-3]):[0-5][0-9]|__:__)$" ErrorMessage="hh:mm" Display="Dynamic" />
        <asp:TextBox ID="txtDay3Out" runat="server" Width="45px" ToolTip="Out" />
        <ajaxToolkit:MaskedEditExtender ID="MEE_txtDay3Out" runat="server" TargetControlID="txtDay3Out" Mask="99:99" MaskType="Time" />
        <asp:RegularExpressionValidator ID="rev_txtDay3Out" runat="server" ControlToValidate="txtDay3Out" ValidationExpression="^(([01]?[0-9]|2[0-3]):[0-5][0-9]|__:__)$" ErrorMessage="hh:mm" Display="Dynamic" />
        <asp:TextBox ID="txtDay3Hours" runat="server" Width="45px" CssClass="hours" ToolTip="Hours (hh:mm)" Text="__:__" />
        <asp:TextBox ID="txtDay3Per" runat="server" Width="35px" ToolTip="% completed" />
        <asp:RangeValidator ID="rv_txtDay3Per" runat="server" ControlToValidate="txtDay3Per" Type="Double" MinimumValue="0" MaximumValue="100" ErrorMessage="0-100" Display="Dynamic" />
        <asp:TextBox ID="txtDescription3" runat="server" Width="90px" ToolTip="Description" />
        <asp:HiddenField ID="HF3" runat="server" />
        <asp:HyperLink ID="HP3" runat="server" Text="Map" Enabled="False" />
      </ItemTemplate>
    </asp:TemplateField>
    <asp:TemplateField HeaderText="Day 4">
      <ItemTemplate>
        <asp:TextBox ID="txtDay4In" runat="server" Width="45px" ToolTip="In" />
        <ajaxToolkit:MaskedEditExtender ID="MEE_txtDay4In" runat="server" TargetControlID="txtDay4In" Mask="99:99" MaskType="Time" />
        <asp:RegularExpressionValidator ID="rev_txtDay4In" runat="server" ControlToValidate="txtDay4In" ValidationExpression="^(([01]?[0-9]|2[0-3]):[0-5][0-9]|__:__)$" ErrorMessage="hh:mm" Display="Dynamic" />
        <asp:TextBox ID="txtDay4Out" runat="server" Width="45px" ToolTip="Out" />
        <ajaxToolkit:MaskedEditExtender ID="MEE_txtDay4Out" runat="server" TargetControlID="txtDay4Out" Mask="99:99" MaskType="Time" />
        <asp:RegularExpressionValidator ID="rev_txtDay4Out" runat="server" ControlToValidate="txtDay4Out" ValidationExpression="^(([01]?[0-9]|2[0-3]):[0-5][0-9]|__:__)$" ErrorMessage="hh:mm" Display="Dynamic" />
        <asp:TextBox ID="txtDay4Hours" runat="server" Width="45px" CssClass="hours" ToolTip="Hours (hh:mm)" Text="__:__" />
        <asp:TextBox ID="txtDay4Per" runat="server" Width="35px" ToolTip="% completed" />
        <asp:RangeValidator ID="rv_txtDay4Per" runat="server" ControlToValidate="txtDay4Per" Type="Double" MinimumValue="0" MaximumValue="100" ErrorMessage="0-100" Display="Dynamic" />
        <asp:TextBox ID="txtDescription4" runat="server" Width="90px" ToolTip="Description" />
        <asp:HiddenField ID="HF4" runat="server" />
        <asp:HyperLink ID="HP4" runat="server" Text="Map" Enabled="False" />
      </ItemTemplate>
    </asp:TemplateField>
    <asp:TemplateField HeaderText="Day 5">
      <ItemTemplate>
        <asp:TextBox ID="txtDay5In" runat="server" Width="45px" ToolTip="In" />
        <ajaxToolkit:MaskedEditExtender ID="MEE_txtDay5In" runat="server" TargetControlID="txtDay5In" Mask="99:99" MaskType="Time" />
        <asp:RegularExpressionValidator ID="rev_txtDay5In" runat="server" ControlToValidate="txtDay5In" ValidationExpression="^(([01]?[0-9]|2[0-3]):[0-5][0-9]|__:__)$" ErrorMessage="hh:mm" Display="Dynamic" />
        <asp:TextBox ID="txtDay5Out" runat="server" Width="45px" ToolTip="Out" />
        <ajaxToolkit:MaskedEditExtender ID="MEE_txtDay5Out" runat="server" TargetControlID="txtDay5Out" Mask="99:99" MaskType="Time" />
        <asp:RegularExpressionValidator ID="rev_txtDay5Out" runat="server" ControlToValidate="txtDay5Out" ValidationExpression="^(([01]?[0-9]|2[0-3]):[0-5][0-9]|__:__)$" ErrorMessage="hh:mm" Display="Dynamic" />
        <asp:TextBox ID="txtDay5Hours" runat="server" Width="45px" CssClass="hours" ToolTip="Hours (hh:mm)" Text="__:__" />
        <asp:TextBox ID="txtDay5Per" runat="server" Width="35px" ToolTip="% completed" />
        <asp:RangeValidator ID="rv_txtDay5Per" runat="server" ControlToValidate="txtDay5Per" Type="Double" MinimumValue="0" MaximumValue="100" ErrorMessage="0-100" Display="Dynamic" />
        <asp:TextBox ID="txtDescription5" runat="server" Width="90px" ToolTip="Description" />
        <asp:HiddenField ID="HF5" runat="server" />
        <asp:HyperLink ID="HP5" runat="server" Text="Map" Enabled="False" />
      </ItemTemplate>
    </asp:TemplateField>
    <asp:TemplateField HeaderText="Day 6">
      <ItemTemplate>
        <asp:TextBox ID="txtDay6In" runat="server" Width="45px" ToolTip="In" />
        <ajaxToolkit:MaskedEditExtender ID="MEE_txtDay6In" runat="server" TargetControlID="txtDay6In" Mask="99:99" MaskType="Time" />
        <asp:RegularExpressionValidator ID="rev_txtDay6In" runat="server" ControlToValidate="txtDay6In" ValidationExpression="^(([01]?[0-9]|2[0-3]):[0-5][0-9]|__:__)$" ErrorMessage="hh:mm" Display="Dynamic" />
        <asp:TextBox ID="txtDay6Out" runat="server" Width="45px" ToolTip="Out" />
        <ajaxToolkit:MaskedEditExtender ID="MEE_txtDay6Out" runat="server" TargetControlID="txtDay6Out" Mask="99:99" MaskType="Time" />
        <asp:RegularExpressionValidator ID="rev_txtDay6Out" runat="server" ControlToValidate="txtDay6Out" ValidationExpression="^(([01]?[0-9]|2[0-3]):[0-5][0-9]|__:__)$" ErrorMessage="hh:mm" Display="Dynamic" />
        <asp:TextBox ID="txtDay6Hours" runat="server" Width="45px" CssClass="hours" ToolTip="Hours (hh:mm)" Text="__:__" />
        <asp:TextBox ID="txtDay6Per" runat="server" Width="35px" ToolTip="% completed" />
        <asp:RangeValidator ID="rv_txtDay6Per" runat="server" ControlToValidate="txtDay6Per" Type="Double" MinimumValue="0" MaximumValue="100" ErrorMessage="0-100" Display="Dynamic" />
        <asp:TextBox ID="txtDescription6" runat="server" Width="90px" ToolTip="Description" />
        <asp:HiddenField ID="HF6" runat="server" />
        <asp:HyperLink ID="HP6" runat="server" Text="Map" Enabled="False" />
      </ItemTemplate>
    </asp:TemplateField>
    <asp:TemplateField HeaderText="Day 7">
      <ItemTemplate>
        <asp:TextBox ID="txtDay7In" runat="server" Width="45px" ToolTip="In" />
        <ajaxToolkit:MaskedEditExtender ID="MEE_txtDay7In" runat="server" TargetControlID="txtDay7In" Mask="99:99" MaskType="Time" />
        <asp:RegularExpressionValidator ID="rev_txtDay7In" runat="server" ControlToValidate="txtDay7In" ValidationExpression="^(([01]?[0-9]|2[0-3]):[0-5][0-9]|__:__)$" ErrorMessage="hh:mm" Display="Dynamic" />
        <asp:TextBox ID="txtDay7Out" runat="server" Width="45px" ToolTip="Out" />
        <ajaxToolkit:MaskedEditExtender ID="MEE_txtDay7Out" runat="server" TargetControlID="txtDay7Out" Mask="99:99" MaskType="Time" />
        <asp:RegularExpressionValidator ID="rev_txtDay7Out" runat="server" ControlToValidate="txtDay7Out" ValidationExpression="^(([01]?[0-9]|2[0-3]):[0-5][0-9]|__:__)$" ErrorMessage="hh:mm" Display="Dynamic" />
        <asp:TextBox ID="txtDay7Hours" runat="server" Width="45px" CssClass="hours" ToolTip="Hours (hh:mm)" Text="__:__" />
        <asp:TextBox ID="txtDay7Per" runat="server" Width="35px" ToolTip="% completed" />
        <asp:RangeValidator ID="rv_txtDay7Per" runat="server" ControlToValidate="txtDay7Per" Type="Double" MinimumValue="0" MaximumValue="100" ErrorMessage="0-100" Display="Dynamic" />
        <asp:TextBox ID="txtDescription7" runat="server" Width="90px" ToolTip="Description" />
        <asp:HiddenField ID="HF7" runat="server" />
        <asp:HyperLink ID="HP7" runat="server" Text="Map" Enabled="False" />
      </ItemTemplate>
    </asp:TemplateField>
    <asp:TemplateField HeaderText="Day 8">
      <ItemTemplate>
        <asp:TextBox ID="txtDay8In" runat="server" Width="45px" ToolTip="In" />
        <ajaxToolkit:MaskedEditExtender ID="MEE_txtDay8In" runat="server" TargetControlID="txtDay8In" Mask="99:99" MaskType="Time" />
        <asp:RegularExpressionValidator ID="rev_txtDay8In" runat="server" ControlToValidate="txtDay8In" ValidationExpression="^(([01]?[0-9]|2[0-3]):[0-5][0-9]|__:__)$" ErrorMessage="hh:mm" Display="Dynamic" />
        <asp:TextBox ID="txtDay8Out" runat="server" Width="45px" ToolTip="Out" />
        <ajaxToolkit:MaskedEditExtender ID="MEE_txtDay8Out" runat="server" TargetControlID="txtDay8Out" Mask="99:99" MaskType="Time" />
        <asp:RegularExpressionValidator ID="rev_txtDay8Out" runat="server" ControlToValidate="txtDay8Out" ValidationExpression="^(([01]?[0-9]|2[0-3]):[0-5][0-9]|__:__)$" ErrorMessage="hh:mm" Display="Dynamic" />
        <asp:TextBox ID="txtDay8Hours" runat="server" Width="45px" CssClass="hours" ToolTip="Hours (hh:mm)" Text="__:__" />
        <asp:TextBox ID="txtDay8Per" runat="server" Width="35px" ToolTip="% completed" />
        <asp:RangeValidator ID="rv_txtDay8Per" runat="server" ControlToValidate="txtDay8Per" Type="Double" MinimumValue="0" MaximumValue="100" ErrorMessage="0-100" Display="Dynamic" />
        <asp:TextBox ID="txtDescription8" runat="server" Width="90px" ToolTip="Description" />
        <asp:HiddenField ID="HF8" runat="server" />
        <asp:HyperLink ID="HP8" runat="server" Text="Map" Enabled="False" />
      </ItemTemplate>
    </asp:TemplateField>
    <asp:TemplateField HeaderText="Day 9">
      <ItemTemplate>
        <asp:TextBox ID="txtDay9In" runat="server" Width="45px" ToolTip="In" />
        <ajaxToolkit:MaskedEditExtender ID="MEE_txtDay9In" runat="server" TargetControlID="txtDay9In" Mask="99:99" MaskType="Time" />
        <asp:RegularExpressionValidator ID="rev_txtDay9In" runat="server" ControlToValidate="txtDay9In" ValidationExpression="^(([01]?[0-9]|2[0-3]):[0-5][0-9]|__:__)$" ErrorMessage="hh:mm" Display="Dynamic" />
        <asp:TextBox ID="txtDay9Out" runat="server" Width="45px" ToolTip="Out" />
        <ajaxToolkit:MaskedEditExtender ID="MEE_txtDay9Out" runat="server" TargetControlID="txtDay9Out" Mask="99:99" MaskType="Time" />
        <asp:RegularExpressionValidator ID="rev_txtDay9Out" runat="server" ControlToValidate="txtDay9Out" ValidationExpression="^(([01]?[0-9]|2[0-3]):[0-5][0-9]|__:__)$" ErrorMessage="hh:mm" Display="Dynamic" />
        <asp:TextBox ID="txtDay9Hours" runat="server" Width="45px" CssClass="hours" ToolTip="Hours (hh:mm)" Text="__:__" />
        <asp:TextBox ID="txtDay9Per" runat="server" Width="35px" ToolTip="% completed" />
        <asp:RangeValidator ID="rv_txtDay9Per" runat="server" ControlToValidate="txtDay9Per" Type="Double" MinimumValue="0" MaximumValue="100" ErrorMessage="0-100" Display="Dynamic" />
        <asp:TextBox ID="txtDescription9" runat="server" Width="90px" ToolTip="Description" />
        <asp:HiddenField ID="HF9" runat="server" />
        <asp:HyperLink ID="HP9" runat="server" Text="Map" Enabled="False" />
      </ItemTemplate>
    </asp:TemplateField>
    <asp:TemplateField HeaderText="Day 10">
      <ItemTemplate>
        <asp:TextBox ID="txtDay10In" runat="server" Width="45px" ToolTip="In" />
        <ajaxToolkit:MaskedEditExtender ID="MEE_txtDay10In" runat="server" TargetControlID="txtDay10In" Mask="99:99" MaskType="Time" />
        <asp:RegularExpressionValidator ID="rev_txtDay10In" runat="server" ControlToValidate="txtDay10In" ValidationExpression="^(([01]?[0-9]|2[0-3]):[0-5][0-9]|__:__)$" ErrorMessage="hh:mm" Display="Dynamic" />
        <asp:TextBox ID="txtDay10Out" runat="server" Width="45px" ToolTip="Out" />
        <ajaxToolkit:MaskedEditExtender ID="MEE_txtDay10Out" runat="server" TargetControlID="txtDay10Out" Mask="99:99" MaskType="Time" />
        <asp:RegularExpressionValidator ID="rev_txtDay10Out" runat="server" ControlToValidate="txtDay10Out" ValidationExpression="^(([01]?[0-9]|2[0-3]):[0-5][0-9]|__:__)$" ErrorMessage="hh:mm" Display="Dynamic" />
        <asp:TextBox ID="txtDay10Hours" runat="server" Width="45px" CssClass="hours" ToolTip="Hours (hh:mm)" Text="__:__" />
        <asp:TextBox ID="txtDay10Per" runat="server" Width="35px" ToolTip="% completed" />
        <asp:RangeValidator ID="rv_txtDay10Per" runat="server" ControlToValidate="txtDay10Per" Type="Double" MinimumValue="0" MaximumValue="100" ErrorMessage="0-100" Display="Dynamic" />
        <asp:TextBox ID="txtDescription10" runat="server" Width="90px" ToolTip="Description" />
        <asp:HiddenField ID="HF10" runat="server" />
        <asp:HyperLink ID="HP10" runat="server" Text="Map" Enabled="False" />
      </ItemTemplate>
    </asp:TemplateField>
    <asp:TemplateField HeaderText="Day 11">
      <ItemTemplate>
        <asp:TextBox ID="txtDay11In" runat="server" Width="45px" ToolTip="In" />
        <ajaxToolkit:MaskedEditExtender ID="MEE_txtDay11In" runat="server" TargetControlID="txtDay11In" Mask="99:99" MaskType="Time" />
        <asp:RegularExpressionValidator ID="rev_txtDay11In" runat="server" ControlToValidate="txtDay11In" ValidationExpression="^(([01]?[0-9]|2[0-3]):[0-5][0-9]|__:__)$" ErrorMessage="hh:mm" Display="Dynamic" />
        <asp:TextBox ID="txtDay11Out" runat="server" Width="45px" ToolTip="Out" />
        <ajaxToolkit:MaskedEditExtender ID="MEE_txtDay11Out" runat="server" TargetControlID="txtDay11Out" Mask="99:99" MaskType="Time" />
        <asp:RegularExpressionValidator ID="rev_txtDay11Out" runat="server" ControlToValidate="txtDay11Out" ValidationExpression="^(([01]?[0-9]|2[0-3]):[0-5][0-9]|__:__)$" ErrorMessage="hh:mm" Display="Dynamic" />
        <asp:TextBox ID="txtDay11Hours" runat="server" Width="45px" CssClass="hours" ToolTip="Hours (hh:mm)" Text="__:__" />
        <asp:TextBox ID="txtDay11Per" runat="server" Width="35px" ToolTip="% completed" />
        <asp:RangeValidator ID="rv_txtDay11Per" runat="server" ControlToValidate="txtDay11Per" Type="Double" MinimumValue="0" MaximumValue="100" ErrorMessage="0-100" Display="Dynamic" />
        <asp:TextBox ID="txtDescription11" runat="server" Width="90px" ToolTip="Description" />
        <asp:HiddenField ID="HF11" runat="server" />
        <asp:HyperLink ID="HP11" runat="server" Text="Map" Enabled="False" />
      </ItemTemplate>
    </asp:TemplateField>
    <asp:TemplateField HeaderText="Day 12">
      <ItemTemplate>
        <asp:TextBox ID="txtDay12In" runat="server" Width="45px" ToolTip="In" />
        <ajaxToolkit:MaskedEditExtender ID="MEE_txtDay12In" runat="server" TargetControlID="txtDay12In" Mask="99:99" MaskType="Time" />
        <asp:RegularExpressionValidator ID="rev_txtDay12In" runat="server" ControlToValidate="txtDay12In" ValidationExpression="^(([01]?[0-9]|2[0-3]):[0-5][0-9]|__:__)$" ErrorMessage="hh:mm" Display="Dynamic" />
        <asp:TextBox ID="txtDay12Out" runat="server" Width="45px" ToolTip="Out" />
        <ajaxToolkit:MaskedEditExtender ID="MEE_txtDay12Out" runat="server" TargetControlID="txtDay12Out" Mask="99:99" MaskType="Time" />
        <asp:RegularExpressionValidator ID="rev_txtDay12Out" runat="server" ControlToValidate="txtDay12Out" ValidationExpression="^(([01]?[0-9]|2[0-3]):[0-5][0-9]|__:__)$" ErrorMessage="hh:mm" Display="Dynamic" />
        <asp:TextBox ID="txtDay12Hours" runat="server" Width="45px" CssClass="hours" ToolTip="Hours (hh:mm)" Text="__:__" />
        <asp:TextBox ID="txtDay12Per" runat="server" Width="35px" ToolTip="% completed" />
        <asp:RangeValidator ID="rv_txtDay12Per" runat="server" ControlToValidate="txtDay12Per" Type="Double" MinimumValue="0" MaximumValue="100" ErrorMessage="0-100" Display="Dynamic" />
        <asp:TextBox ID="txtDescription12" runat="server" Width="90px" ToolTip="Description" />
        <asp:HiddenField ID="HF12" runat="server" />
        <asp:HyperLink ID="HP12" runat="server" Text="Map" Enabled="False" />
      </ItemTemplate>
    </asp:TemplateField>
    <asp:TemplateField HeaderText="Day 13">
      <ItemTemplate>
        <asp:TextBox ID="txtDay13In" runat="server" Width="45px" ToolTip="In" />
        <ajaxToolkit:MaskedEditExtender ID="MEE_txtDay13In" runat="server" TargetControlID="txtDay13In" Mask="99:99" MaskType="Time" />
        <asp:RegularExpressionValidator ID="rev_txtDay13In" runat="server" ControlToValidate="txtDay13In" ValidationExpression="^(([01]?[0-9]|2[0-3]):[0-5][0-9]|__:__)$" ErrorMessage="hh:mm" Display="Dynamic" />
        <asp:TextBox ID="txtDay13Out" runat="server" Width="45px" ToolTip="Out" />
        <ajaxToolkit:MaskedEditExtender ID="MEE_txtDay13Out" runat="server" TargetControlID="txtDay13Out" Mask="99:99" MaskType="Time" />
        <asp:RegularExpressionValidator ID="rev_txtDay13Out" runat="server" ControlToValidate="txtDay13Out" ValidationExpression="^(([01]?[0-9]|2[0-3]):[0-5][0-9]|__:__)$" ErrorMessage="hh:mm" Display="Dynamic" />
        <asp:TextBox ID="txtDay13Hours" runat="server" Width="45px" CssClass="hours" ToolTip="Hours (hh:mm)" Text="__:__" />
        <asp:TextBox ID="txtDay13Per" runat="server" Width="35px" ToolTip="% completed" />
        <asp:RangeValidator ID="rv_txtDay13Per" runat="server" ControlToValidate="txtDay13Per" Type="Double" MinimumValue="0" MaximumValue="100" ErrorMessage="0-100" Display="Dynamic" />
        <asp:TextBox ID="txtDescription13" runat="server" Width="90px" ToolTip="Description" />
        <asp:HiddenField ID="HF13" runat="server" />
        <asp:HyperLink ID="HP13" runat="server" Text="Map" Enabled="False" />
      </ItemTemplate>
    </asp:TemplateField>
    <asp:TemplateField HeaderText="Day 14">
      <ItemTemplate>
        <asp:TextBox ID="txtDay14In" runat="server" Width="45px" ToolTip="In" />
        <ajaxToolkit:MaskedEditExtender ID="MEE_txtDay14In" runat="server" TargetControlID="txtDay14In" Mask="99:99" MaskType="Time" />
        <asp:RegularExpressionValidator ID="rev_txtDay14In" runat="server" ControlToValidate="txtDay14In" ValidationExpression="^(([01]?[0-9]|2[0-3]):[0-5][0-9]|__:__)$" ErrorMessage="hh:mm" Display="Dynamic" />
        <asp:TextBox ID="txtDay14Out" runat="server" Width="45px" ToolTip="Out" />
        <ajaxToolkit:MaskedEditExtender ID="MEE_txtDay14Out" runat="server" TargetControlID="txtDay14Out" Mask="99:99" MaskType="Time" />
        <asp:RegularExpressionValidator ID="rev_txtDay14Out" runat="server" ControlToValidate="txtDay14Out" ValidationExpression="^(([01]?[0-9]|2[0-3]):[0-5][0-9]|__:__)$" ErrorMessage="hh:mm" Display="Dynamic" />
        <asp:TextBox ID="txtDay14Hours" runat="server" Width="45px" CssClass="hours" ToolTip="Hours (hh:mm)" Text="__:__" />
        <asp:TextBox ID="txtDay14Per" runat="server" Width="35px" ToolTip="% completed" />
        <asp:RangeValidator ID="rv_txtDay14Per" runat="server" ControlToValidate="txtDay14Per" Type="Double" MinimumValue="0" MaximumValue="100" ErrorMessage="0-100" Display="Dynamic" />
        <asp:TextBox ID="txtDescription14" runat="server" Width="90px" ToolTip="Description" />
        <asp:HiddenField ID="HF14" runat="server" />
        <asp:HyperLink ID="HP14" runat="server" Text="Map" Enabled="False" />
      </ItemTemplate>
    </asp:TemplateField>
    <asp:TemplateField>
      <ItemTemplate>
        <asp:Label ID="LabTimesheetDetailId" runat="server" Text='<%# Eval("TimesheetDetailId") %>' style="display:none" />
        <asp:Label ID="lblStatusDescription" runat="server" Text='<%# Eval("StatusName") %>' />
        <asp:Label ID="lblWarning" runat="server" Text="% over 100" ForeColor="Red" Visible="False" />
        <asp:ImageButton ID="imgItemDel" runat="server" ImageUrl="~/images/delete.png" AlternateText="Delete" CommandName="DeleteRow" Visible="False" CausesValidation="False" />
      </ItemTemplate>
    </asp:TemplateField>
  </Columns>
</asp:GridView>
<asp:Button ID="btnSaveDown" runat="server" Text="Save" />
<asp:Button ID="btnSubmitDown" runat="server" Text="Submit" />
<asp:Button ID="btnUnSubmitDown" runat="server" Text="Unsubmit" CausesValidation="False" />
<asp:Button ID="btnDelete" runat="server" Text="Delete" CausesValidation="False" />
<br /><span class="caption">Copy Date</span>
<asp:TextBox ID="txtCopyDate" runat="server" />
<asp:Label ID="labCopyDate" runat="server" Text="" Visible="False" ForeColor="Red" />
<ajaxToolkit:CalendarExtender ID="ce_CopyDate" runat="server" TargetControlID="txtCopyDate" />
<asp:CompareValidator ID="cv__CopyDate" runat="server" ControlToValidate="txtCopyDate" ErrorMessage="*" Display="Dynamic" Operator="DataTypeCheck" Type="Date" />
<asp:Button ID="btnCopy" runat="server" Text="Copy" />
<asp:Button ID="btnPrint" runat="server" Text="Print" CausesValidation="False" />
</ContentTemplate></asp:UpdatePanel>
</div>
</div>
</form>
</body>
</html>
