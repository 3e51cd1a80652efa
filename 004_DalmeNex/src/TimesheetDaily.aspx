<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="TimesheetDaily.aspx.vb" Inherits="DalmeNex.TimesheetDaily" %>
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
<head id="hd" runat="server"><title>Timesheet Daily</title><link href="Styles/site.css" rel="stylesheet" type="text/css" /><script src="Scripts/site.js" type="text/javascript"></script><script type="text/javascript" src="Scripts/timesheet.js"></script></head>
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
<asp:Button ID="btnWeeklyView" runat="server" Text="Weekly View" CausesValidation="False" />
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
<asp:RequiredFieldValidator ID="rfvTimeEntryDate" runat="server" ControlToValidate="txtTimeEntryDate" ErrorMessage="*" Display="Dynamic" />
<ajaxToolkit:CalendarExtender ID="CalendarExtender_TimeEntryDate" runat="server" TargetControlID="txtTimeEntryDate" />
<asp:CompareValidator ID="cvTimeEntryDate" runat="server" ControlToValidate="txtTimeEntryDate" ErrorMessage="*" Display="Dynamic" Operator="DataTypeCheck" Type="Date" />
<br /><span class="caption">Timesheet Status</span>
<asp:DropDownList ID="ddTimesheetStatus" runat="server" />
</ContentTemplate></asp:UpdatePanel>
<asp:UpdatePanel ID="upGrid" runat="server" UpdateMode="Always"><ContentTemplate>
<asp:ImageButton ID="btnAddRow" runat="server" ImageUrl="~/images/blank.png" AlternateText="Add Row" CausesValidation="False" />
<asp:Label ID="lblNoWorkingDay" runat="server" Text="No Working Day" Visible="False" ForeColor="Red" />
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
    <asp:TemplateField HeaderText="Date">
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
<asp:Button ID="btnPrint" runat="server" Text="Print" CausesValidation="False" />
</ContentTemplate></asp:UpdatePanel>
<asp:UpdatePanel ID="UpdatePanel1" runat="server" UpdateMode="Always"><ContentTemplate>
<asp:UpdatePanel ID="upAddIn" runat="server" UpdateMode="Always"><ContentTemplate>
<uc:FormTagA ID="tagFormA" runat="server" />
<br /><span class="caption">Attendance In</span>
<asp:TextBox ID="txtAttendanceIn" runat="server" />
<ajaxToolkit:MaskedEditExtender ID="MEE_txtAttendanceIn" runat="server" TargetControlID="txtAttendanceIn" Mask="99:99" MaskType="Time" />
<asp:RegularExpressionValidator ID="rev_txtAttendanceIn" runat="server" ValidationGroup="Attendance" ControlToValidate="txtAttendanceIn" ErrorMessage="hh:mm" Display="Dynamic" ValidationExpression="^(([01]?[0-9]|2[0-3]):[0-5][0-9]|__:__)$" />
<asp:RequiredFieldValidator ID="rfvAttendanceIn" runat="server" ValidationGroup="Attendance" ControlToValidate="txtAttendanceIn" ErrorMessage="*" Display="Dynamic" />
<br /><span class="caption">Attendance Out</span>
<asp:TextBox ID="txtAttendanceOut" runat="server" />
<ajaxToolkit:MaskedEditExtender ID="MEEAttendanceOut" runat="server" TargetControlID="txtAttendanceOut" Mask="99:99" MaskType="Time" />
<asp:RegularExpressionValidator ID="revAttendanceOut" runat="server" ValidationGroup="Attendance" ControlToValidate="txtAttendanceOut" ErrorMessage="hh:mm" Display="Dynamic" ValidationExpression="^(([01]?[0-9]|2[0-3]):[0-5][0-9]|__:__)$" />
<br /><span class="caption">Absence Type</span>
<asp:DropDownList ID="ddAbsenceType" runat="server" />
<asp:RequiredFieldValidator ID="rfvAbsenceType" runat="server" ValidationGroup="Attendance" ControlToValidate="ddAbsenceType" ErrorMessage="*" Display="Dynamic" />
<br /><span class="caption">Status</span>
<asp:RadioButtonList ID="radStatus" runat="server" RepeatDirection="Horizontal" />
<asp:RequiredFieldValidator ID="rfvStatusId" runat="server" ValidationGroup="Attendance" ControlToValidate="radStatus" ErrorMessage="*" Display="Dynamic" />
<asp:HiddenField ID="HFAttendance" runat="server" />
<asp:Button ID="imgSave" runat="server" ValidationGroup="Attendance" Text="Save" />
<asp:Button ID="imgupdate" runat="server" ValidationGroup="Attendance" Text="Update" />
<asp:Button ID="imgDelete" runat="server" Text="Delete" CausesValidation="False" />
<asp:Label ID="lblMoreThanOneRecord" runat="server" Text="More Than One Record" Visible="False" ForeColor="Red" />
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
<asp:UpdatePanel ID="UpdatePanel2" runat="server" UpdateMode="Always"><ContentTemplate>
<asp:GridView ID="grdEmployeeAttendance" runat="server" CssClass="grid" AutoGenerateColumns="False" DataKeyNames="EmployeeAttendanceId" AllowPaging="True" AllowSorting="True">
  <Columns>
    <asp:BoundField DataField="AttendanceIn" HeaderText="In" SortExpression="AttendanceIn" />
    <asp:BoundField DataField="AttendanceOut" HeaderText="Out" SortExpression="AttendanceOut" />
    <asp:BoundField DataField="AbsenceTypeName" HeaderText="Absence Type" SortExpression="AbsenceTypeName" />
    <asp:TemplateField HeaderText="Map">
      <ItemTemplate><asp:HyperLink ID="HPAttendance" runat="server" Text="Map" Enabled="False" /></ItemTemplate>
    </asp:TemplateField>
    <asp:BoundField DataField="StatusName" HeaderText="Status" SortExpression="StatusName" />
    <asp:CommandField ShowSelectButton="True" SelectText="Edit" ButtonType="Link" />
  </Columns>
</asp:GridView>
<asp:Label ID="lblNoRecordMessage" runat="server" Text="No Record Message" />
<asp:Button ID="btnback" runat="server" Text="Back" CausesValidation="False" />
<asp:Button ID="btnAdd" runat="server" Text="Add New" CausesValidation="False" />
</ContentTemplate></asp:UpdatePanel>
<uc:FormTagD ID="FormTagD" runat="server" />
</div>
</div>
</form>
</body>
</html>
