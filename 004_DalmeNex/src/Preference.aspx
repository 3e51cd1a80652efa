<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="Preference.aspx.vb" Inherits="DalmeNex.Preference" %>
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
<head id="hd" runat="server"><title>Preference</title><link href="Styles/site.css" rel="stylesheet" type="text/css" /><script src="Scripts/site.js" type="text/javascript"></script><script type="text/javascript">function showTab_Timesheetsetup() { var e = document.getElementById("secTimesheet"); if (e) e.scrollIntoView(); }</script></head>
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
<asp:Label ID="LabOrganization" runat="server" Text="Organization" />
<asp:Label ID="LabGeneralPreferences1" runat="server" Text="General Preferences1" />
<asp:Label ID="LabInvoiceSetup1" runat="server" Text="Invoice Setup1" />
<asp:Label ID="LabTaskSetup1" runat="server" Text="Task Setup1" />
<asp:Label ID="LabProjectSetup1" runat="server" Text="Project Setup1" />
<asp:Label ID="LabTimeOffSetup1" runat="server" Text="Time Off Setup1" />
<asp:Label ID="LabExpenseSetup1" runat="server" Text="Expense Setup1" />
<asp:Label ID="LabTimesheetSetup1" runat="server" Text="Timesheet Setup1" />
<asp:Label ID="LabName" runat="server" Text="Name" />
<br /><asp:TextBox ID="txtName" runat="server" />
<asp:RequiredFieldValidator ID="rfvName" runat="server" ControlToValidate="txtName" ErrorMessage="*" Display="Dynamic" />
<asp:Label ID="LabEmail" runat="server" Text="Record updated" />
<br /><asp:TextBox ID="txtEmail" runat="server" />
<asp:RequiredFieldValidator ID="rfvEmail" runat="server" ControlToValidate="txtEmail" ErrorMessage="*" Display="Dynamic" />
<asp:Label ID="LabAddress1" runat="server" Text="Address1" />
<br /><asp:TextBox ID="txtAddress1" runat="server" />
<asp:Label ID="LabAddress2" runat="server" Text="Address2" />
<br /><asp:TextBox ID="txtAddress2" runat="server" />
<asp:Label ID="LabZipCode" runat="server" Text="Zip Code" />
<br /><asp:TextBox ID="txtZipCode" runat="server" />
<asp:Label ID="LabCity" runat="server" Text="City" />
<br /><asp:TextBox ID="txtCity" runat="server" />
<asp:Label ID="LabCountry" runat="server" Text="Country" />
<br /><asp:DropDownList ID="ddCountry" runat="server" />
<asp:RequiredFieldValidator ID="rfvCountry" runat="server" ControlToValidate="ddCountry" ErrorMessage="*" Display="Dynamic" />
<asp:Label ID="LabTelephone" runat="server" Text="Telephone" />
<br /><asp:TextBox ID="txtTelephone" runat="server" />
<asp:Label ID="LabFax" runat="server" Text="Fax" />
<br /><asp:TextBox ID="txtFax" runat="server" />
<asp:Label ID="LabTimeZone" runat="server" Text="Time Zone" />
<br /><asp:DropDownList ID="ddTimeZone" runat="server" />
<asp:Button ID="imgupdateOrganization" runat="server" Text="Save Organization" />
<asp:Label ID="lblupdateOrganization" runat="server" Text="Save Organization" />
<asp:Label ID="LabEnablePasswordComplexity" runat="server" Text="Enable Password Complexity" />
<br /><asp:CheckBox ID="chkEnablePasswordComplexity" runat="server" />
<asp:Label ID="LabLockSubmittedRecords" runat="server" Text="Lock Submitted Records" />
<br /><asp:CheckBox ID="chkLockSubmittedRecords" runat="server" />
<asp:Label ID="LabLockInApprovalApprovedRecords" runat="server" Text="Lock In Approval Approved Records" />
<br /><asp:CheckBox ID="chkLockInApprovalApprovedRecords" runat="server" />
<asp:Label ID="LabUseElectronicSignature" runat="server" Text="Use Electronic Signature" />
<br /><asp:CheckBox ID="chkUseElectronicSignature" runat="server" />
<asp:Label ID="LabShowAdditionalDepartmentInformationInEmployee" runat="server" Text="Show Additional Department Information In Employee" />
<br /><asp:CheckBox ID="chkShowAdditionalDepartmentInformationInEmployee" runat="server" />
<asp:Label ID="LabShowEmployeeNameWithCode" runat="server" Text="Show Employee Name With Code" />
<br /><asp:CheckBox ID="chkShowEmployeeNameWithCode" runat="server" />
<asp:Label ID="LabShowDisableEmployeesInReport" runat="server" Text="Show Disable Employees In Report" />
<br /><asp:CheckBox ID="chkShowDisableEmployeesInReport" runat="server" />
<asp:Label ID="LabPasswordExpiryPeriod" runat="server" Text="Password Expiry Period" />
<br /><asp:TextBox ID="txtPasswordExpiryPeriod" runat="server" TextMode="Password" />
<asp:CompareValidator ID="CvPasswordExpiryPeriod" runat="server" ControlToValidate="txtPasswordExpiryPeriod" ErrorMessage="*" Display="Dynamic" Operator="DataTypeCheck" Type="Double" />
<asp:Label ID="LabSessionTimeOut" runat="server" Text="Session Time Out" />
<br /><asp:TextBox ID="txtSessionTimeOut" runat="server" />
<asp:CompareValidator ID="CvSessionTimeOut" runat="server" ControlToValidate="txtSessionTimeOut" ErrorMessage="*" Display="Dynamic" Operator="DataTypeCheck" Type="String" />
<asp:Label ID="LabPageSize" runat="server" Text="Page Size" />
<br /><asp:DropDownList ID="ddPageSize" runat="server" />
<asp:Label ID="LabCurrencySymb" runat="server" Text="Currency Symb" />
<br /><asp:DropDownList ID="ddCurrencySymb" runat="server" />
<asp:Label ID="LabFromEmailAddress" runat="server" Text="From Email Address" />
<br /><asp:TextBox ID="txtFromEmailAddress" runat="server" />
<asp:Label ID="LabStandardandFormat" runat="server" Text="Standardand Format" />
<br /><asp:DropDownList ID="ddStandardandFormat" runat="server" />
<asp:Label ID="LabCompanyLogo" runat="server" Text="Company Logo" />
<ajaxToolkit:AsyncFileUpload ID="afuLogoPicture" runat="server" />
<asp:Label ID="lblLimitExceed" runat="server" Text="The logo must not exceed 512 KB" />
<asp:Label ID="LabShowCompanyOwnLogoInformation" runat="server" Text="Show Company Own Logo Information" />
<br /><asp:CheckBox ID="chkShowCompanyOwnLogo" runat="server" Text="Show Company Own Logo" />
<asp:Button ID="btnGeneralPreferences" runat="server" Text="Save General Preferences" />
<asp:Label ID="LabGeneralPreferences" runat="server" Text="Save General Preferences" />
<asp:Label ID="LabShowProjectNameForInvoiceReport" runat="server" Text="Show Project Name For Invoice Report" />
<br /><asp:CheckBox ID="chkShowProjectNameInInvoiceReport" runat="server" Text="Show Project Name In Invoice Report" />
<asp:Label ID="LabShowBillingRateForInvoiceReport" runat="server" Text="Show Billing Rate For Invoice Report" />
<br /><asp:CheckBox ID="chkShowBillingRateInInvoiceReport" runat="server" Text="Show Billing Rate In Invoice Report" />
<asp:Label ID="LabShowEntryDateInInvoiceReport" runat="server" Text="Show Entry Date In Invoice Report" />
<br /><asp:CheckBox ID="chkShowEntryDateInInvoiceReport" runat="server" />
<asp:Label ID="LabShowEmployeeNameInInvoiceReport" runat="server" Text="Show Employee Name In Invoice Report" />
<br /><asp:CheckBox ID="chkShowEmployeeNameInInvoiceReport" runat="server" />
<asp:Label ID="LabShowWorkTypeInInvoiceDescription" runat="server" Text="Show Work Type In Invoice Description" />
<br /><asp:CheckBox ID="chkShowWorkTypeInInvoiceDescription" runat="server" />
<asp:Label ID="LabRoundOffTaxValueInInvoice" runat="server" Text="Round Off Tax Value In Invoice" />
<br /><asp:CheckBox ID="chkRoundOffTaxValueInInvoice" runat="server" />
<asp:Label ID="LabInvoiceNoPrefix" runat="server" Text="Invoice No Prefix" />
<br /><asp:TextBox ID="txtInvoiceNoPrefix" runat="server" />
<asp:Label ID="LabInvoiceBillingType" runat="server" Text="Invoice Billing Type" />
<br /><asp:DropDownList ID="ddInvoiceBillingType" runat="server" />
<asp:Label ID="LabInvoiceFooter" runat="server" Text="Invoice Footer" />
<br /><asp:TextBox ID="txtInvoiceFooter" runat="server" />
<asp:Button ID="btnInvoiceSetup" runat="server" Text="Save Invoice Setup" />
<asp:Label ID="LabInvoiceSetup" runat="server" Text="Save Invoice Setup" />
<asp:Label ID="LabShowProjectNameForTask" runat="server" Text="Show Project Name For Task" />
<br /><asp:CheckBox ID="chkShowProjectNameInTask" runat="server" Text="Show Project Name In Task" />
<asp:Label ID="LabShowClientNameForTask" runat="server" Text="Show Client Name For Task" />
<br /><asp:CheckBox ID="chkShowClientNameInTask" runat="server" Text="Show Client Name In Task" />
<asp:Label ID="LabSortTaskBy" runat="server" Text="Sort Task By" />
<br /><asp:DropDownList ID="ddSortTaskBy" runat="server" />
<asp:Button ID="BtnTaskSetup" runat="server" Text="Save Task Setup" />
<asp:Label ID="LabTaskSetup" runat="server" Text="Save Task Setup" />
<asp:Label ID="LabAutoGenerateProjectCode" runat="server" Text="Auto Generate Project Code" />
<br /><asp:CheckBox ID="chkAutoGenerateProjectCode" runat="server" />
<asp:Label ID="LabShowCompletedProjectInProjectList" runat="server" Text="Show Completed Project In Project List" />
<br /><asp:CheckBox ID="chkShowCompletedProjectInProjectList" runat="server" />
<asp:Label ID="LabShowClientDepartmentInProject" runat="server" Text="Show Client Department In Project" />
<br /><asp:CheckBox ID="chkShowClientDepartmentInProject" runat="server" />
<asp:Label ID="LabIncludeCurrentYearInProjectCode" runat="server" Text="Include Current Year In Project Code" />
<br /><asp:CheckBox ID="chkIncludeCurrentYearInProjectCode" runat="server" />
<asp:Label ID="LabAutomaticallyIncludeAdministratorInProjectTeam" runat="server" Text="Automatically Include Administrator In Project Team" />
<br /><asp:CheckBox ID="chkAutomaticallyIncludeAdministratorInProjectTeam" runat="server" />
<asp:Label ID="LabShowDisableProjectInReport" runat="server" Text="Show Disable Project In Report" />
<br /><asp:CheckBox ID="chkShowDisableProjectInReport" runat="server" />
<asp:Label ID="LabProjectTemplateMandatory" runat="server" Text="Project Template Mandatory" />
<br /><asp:CheckBox ID="chkProjectTemplateMandatory" runat="server" />
<asp:Label ID="LabProjectCodePrefix" runat="server" Text="Project Code Prefix" />
<br /><asp:TextBox ID="txtProjectCodePrefix" runat="server" />
<asp:Button ID="BtnProjectSetup" runat="server" Text="Save Project Setup" />
<asp:Label ID="LabProjectSetup" runat="server" Text="Save Project Setup" />
<asp:Label ID="LabShowProjectForTimeOff" runat="server" Text="Show Project For Time Off" />
<br /><asp:CheckBox ID="chkShowProjectForTimeOff" runat="server" />
<asp:Label ID="LabShowTimeOffType" runat="server" Text="Show Time Off Type" />
<br /><asp:DropDownList ID="ddShowTimeOffType" runat="server" />
<asp:Button ID="ButTimeOffSetup" runat="server" Text="Save Time Off Setup" />
<asp:Label ID="LabTimeOffSetup" runat="server" Text="Save Time Off Setup" />
<asp:Label ID="LabShowClientForExpenseSheet" runat="server" Text="Show Client For Expense Sheet" />
<br /><asp:CheckBox ID="chkShowClientInExpenseSheet" runat="server" Text="Show Client In Expense Sheet" />
<asp:Label ID="LabShowTaskForExpenseSheet" runat="server" Text="Show Task For Expense Sheet" />
<br /><asp:CheckBox ID="chkShowTaskinExpenseSheet" runat="server" Text="Show Taskin Expense Sheet" />
<asp:Label ID="LabExpenseSheetPrintFooter" runat="server" Text="Expense Sheet Print Footer" />
<br /><asp:TextBox ID="txtExpenseSheetPrintFooter" runat="server" />
<asp:Button ID="ButExpenseSetup" runat="server" Text="Save Expense Setup" />
<asp:Label ID="LabExpenseSetup" runat="server" Text="Save Expense Setup" />
<h3 id="secTimesheet">Timesheet Setup</h3>
<asp:Label ID="LabUseGeoMap" runat="server" Text="Use Geo Map" />
<br /><asp:CheckBox ID="chckGeoMap" runat="server" Text="Geo Map" />
<asp:Label ID="LabShowClockStartEnd" runat="server" Text="Show Clock Start End" />
<br /><asp:CheckBox ID="chkShowClockStartEnd" runat="server" />
<asp:Label ID="LabShowClientinTimesheet" runat="server" Text="Show Clientin Timesheet" />
<br /><asp:CheckBox ID="chkShowClientinTimesheet" runat="server" />
<asp:Label ID="LabShowDescriptioninWeekView" runat="server" Text="Show Descriptionin Week View" />
<br /><asp:CheckBox ID="chkShowDescriptioninWeekView" runat="server" />
<asp:Label ID="LabShowCompletedProjectinTimesheet" runat="server" Text="Show Completed Projectin Timesheet" />
<br /><asp:CheckBox ID="chkShowCompletedProjectinTimesheet" runat="server" />
<asp:Label ID="LabShowCompletedTaskinTimeSheet" runat="server" Text="Show Completed Taskin Time Sheet" />
<br /><asp:CheckBox ID="chkShowCompletedTaskinTimeSheet" runat="server" />
<asp:Label ID="LabShowWorkTypeinTimeSheet" runat="server" Text="Show Work Typein Time Sheet" />
<br /><asp:CheckBox ID="chkShowWorkTypeinTimeSheet" runat="server" />
<asp:Label ID="LabShowCostCenterinTimeSheet" runat="server" Text="Show Cost Centerin Time Sheet" />
<br /><asp:CheckBox ID="chkShowCostCenterinTimeSheet" runat="server" />
<asp:Label ID="LabShowTimeOffinTimesheet" runat="server" Text="Show Time Offin Timesheet" />
<br /><asp:CheckBox ID="chkShowTimeOffinTimesheet" runat="server" />
<asp:Label ID="LabShowCopyTimesheetButton" runat="server" Text="Show Copy Timesheet Button" />
<br /><asp:CheckBox ID="chkShowCopyTimesheetButton" runat="server" />
<asp:Label ID="LabShowCopyActivitiesButtonInTimesheet" runat="server" Text="Show Copy Activities Button In Timesheet" />
<br /><asp:CheckBox ID="chkShowCopyActivitiesButtonInTimesheet" runat="server" />
<asp:Label ID="LabEnableOfflineTimesheet" runat="server" Text="Enable Offline Timesheet" />
<br /><asp:CheckBox ID="chkEnableOfflineTimesheet" runat="server" />
<asp:Label ID="LabShowAllinApprovalPopup" runat="server" Text="Show Allin Approval Popup" />
<br /><asp:CheckBox ID="chkShowAllinApprovalPopup" runat="server" />
<asp:Label ID="LabShowTaskPercentageInTimesheet" runat="server" Text="Show Task Percentage In Timesheet" />
<br /><asp:CheckBox ID="chkShowTaskPercentageInTimesheet" runat="server" />
<asp:Label ID="LabCalculateTaskPercentageAutomatically" runat="server" Text="Calculate Task Percentage Automatically" />
<br /><asp:CheckBox ID="chkCalculateTaskPercentageAutomatically" runat="server" />
<asp:Label ID="LabNumberOfBlankRowsinTimesheet" runat="server" Text="Number Of Blank Rowsin Timesheet" />
<br /><asp:TextBox ID="txtNumberOfBlankRowsinTimesheet" runat="server" />
<asp:CompareValidator ID="CvNumberOfBlankRowsinTimesheet" runat="server" ControlToValidate="txtNumberOfBlankRowsinTimesheet" ErrorMessage="*" Display="Dynamic" Operator="DataTypeCheck" Type="Double" />
<asp:Label ID="LabTimesheetPeriodsOverdue" runat="server" Text="Timesheet Periods Overdue" />
<br /><asp:TextBox ID="txtTimesheetPeriodsOverdue" runat="server" />
<asp:CompareValidator ID="CvTimesheetPeriodsOverdue" runat="server" ControlToValidate="txtTimesheetPeriodsOverdue" ErrorMessage="*" Display="Dynamic" Operator="DataTypeCheck" Type="Double" />
<asp:Label ID="LabTimeEntryHoursFormat" runat="server" Text="Time Entry Hours Format" />
<br /><asp:DropDownList ID="ddTimeEntryHoursFormat" runat="server" />
<asp:Label ID="LabTimeEntryClockFormat" runat="server" Text="Time Entry Clock Format" />
<br /><asp:DropDownList ID="ddTimeEntryClockFormat" runat="server" />
<asp:Label ID="LabShowAdditionalTaskInformationTypeinTimesheet" runat="server" Text="Show Additional Task Information Typein Timesheet" />
<br /><asp:DropDownList ID="ddShowAdditionalTaskInformationTypeinTimesheet" runat="server" />
<asp:Label ID="LabShowAdditionalProjectInformationTypeinTimesheet" runat="server" Text="Show Additional Project Information Typein Timesheet" />
<br /><asp:DropDownList ID="ddShowAdditionalProjectInformationTypeinTimesheet" runat="server" />
<asp:Label ID="LabTimeEntryMode" runat="server" Text="Time Entry Mode" />
<br /><asp:DropDownList ID="ddTimeEntryMode" runat="server" />
<asp:Label ID="LabSortTimesheetBy" runat="server" Text="Sort Timesheet By" />
<br /><asp:DropDownList ID="ddSortTimesheetBy" runat="server" />
<asp:Label ID="LabShowCostCenterInTimesheetBy" runat="server" Text="Show Cost Center In Timesheet By" />
<br /><asp:DropDownList ID="ddShowCostCenterInTimesheetBy" runat="server" />
<asp:Label ID="LabTimesheetPrintFooter" runat="server" Text="Timesheet Print Footer" />
<br /><asp:TextBox ID="txtTimesheetPrintFooter" runat="server" />
<asp:Button ID="ButTimesheetSetup" runat="server" Text="Save Timesheet Setup" />
<asp:Label ID="LabTimesheetSetup" runat="server" Text="Save Timesheet Setup" />
<uc:FormTagB ID="tagFormB" runat="server" />
</ContentTemplate></asp:UpdatePanel>
</div>
</div>
</form>
</body>
</html>
