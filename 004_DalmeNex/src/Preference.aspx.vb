Imports TTS
Imports System.Security.Cryptography
Imports System.Net.Mail
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.HttpServerUtility
Imports System.Globalization
Imports System.Web.UI.WebControls.Image
Imports System.Web.UI.DataVisualization.Charting
Imports System.Web.UI.HtmlControls

Partial Public Class Preference
    Inherits System.Web.UI.Page

    '''<summary>
    '''hd control.
    '''</summary>
    Protected WithEvents hd As Global.System.Web.UI.HtmlControls.HtmlHead

    '''<summary>
    '''frm control.
    '''</summary>
    Protected WithEvents frm As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''ToolkitScriptManager1 control.
    '''</summary>
    Protected WithEvents ToolkitScriptManager1 As Global.AjaxControlToolkit.ToolkitScriptManager

    '''<summary>
    '''panelUpdateProgress control.
    '''</summary>
    Protected WithEvents panelUpdateProgress As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''UpdateProg1 control.
    '''</summary>
    Protected WithEvents UpdateProg1 As Global.System.Web.UI.UpdateProgress

    '''<summary>
    '''ModalProgress control.
    '''</summary>
    Protected WithEvents ModalProgress As Global.AjaxControlToolkit.ModalPopupExtender

    '''<summary>
    '''tagStartTags control.
    '''</summary>
    Protected WithEvents tagStartTags As Global.DalmeNex.StartTags

    '''<summary>
    '''tagMenu control.
    '''</summary>
    Protected WithEvents tagMenu As Global.DalmeNex.MenuTag

    '''<summary>
    '''tagLeftMenu1 control.
    '''</summary>
    Protected WithEvents tagLeftMenu1 As Global.DalmeNex.LeftMenu

    '''<summary>
    '''tagHeader control.
    '''</summary>
    Protected WithEvents tagHeader As Global.DalmeNex.HeaderTag

    '''<summary>
    '''tagNavigation control.
    '''</summary>
    Protected WithEvents tagNavigation As Global.DalmeNex.NavigationTag

    '''<summary>
    '''upAdd control.
    '''</summary>
    Protected WithEvents upAdd As Global.System.Web.UI.UpdatePanel

    '''<summary>
    '''tagFormA control.
    '''</summary>
    Protected WithEvents tagFormA As Global.DalmeNex.FormTagA

    '''<summary>
    '''LabOrganization control.
    '''</summary>
    Protected WithEvents LabOrganization As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LabGeneralPreferences1 control.
    '''</summary>
    Protected WithEvents LabGeneralPreferences1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LabInvoiceSetup1 control.
    '''</summary>
    Protected WithEvents LabInvoiceSetup1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LabTaskSetup1 control.
    '''</summary>
    Protected WithEvents LabTaskSetup1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LabProjectSetup1 control.
    '''</summary>
    Protected WithEvents LabProjectSetup1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LabTimeOffSetup1 control.
    '''</summary>
    Protected WithEvents LabTimeOffSetup1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LabExpenseSetup1 control.
    '''</summary>
    Protected WithEvents LabExpenseSetup1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LabTimesheetSetup1 control.
    '''</summary>
    Protected WithEvents LabTimesheetSetup1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LabName control.
    '''</summary>
    Protected WithEvents LabName As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtName control.
    '''</summary>
    Protected WithEvents txtName As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''rfvName control.
    '''</summary>
    Protected WithEvents rfvName As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''LabEmail control.
    '''</summary>
    Protected WithEvents LabEmail As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtEmail control.
    '''</summary>
    Protected WithEvents txtEmail As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''rfvEmail control.
    '''</summary>
    Protected WithEvents rfvEmail As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''LabAddress1 control.
    '''</summary>
    Protected WithEvents LabAddress1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtAddress1 control.
    '''</summary>
    Protected WithEvents txtAddress1 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''LabAddress2 control.
    '''</summary>
    Protected WithEvents LabAddress2 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtAddress2 control.
    '''</summary>
    Protected WithEvents txtAddress2 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''LabZipCode control.
    '''</summary>
    Protected WithEvents LabZipCode As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtZipCode control.
    '''</summary>
    Protected WithEvents txtZipCode As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''LabCity control.
    '''</summary>
    Protected WithEvents LabCity As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtCity control.
    '''</summary>
    Protected WithEvents txtCity As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''LabCountry control.
    '''</summary>
    Protected WithEvents LabCountry As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ddCountry control.
    '''</summary>
    Protected WithEvents ddCountry As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''rfvCountry control.
    '''</summary>
    Protected WithEvents rfvCountry As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''LabTelephone control.
    '''</summary>
    Protected WithEvents LabTelephone As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtTelephone control.
    '''</summary>
    Protected WithEvents txtTelephone As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''LabFax control.
    '''</summary>
    Protected WithEvents LabFax As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtFax control.
    '''</summary>
    Protected WithEvents txtFax As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''LabTimeZone control.
    '''</summary>
    Protected WithEvents LabTimeZone As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ddTimeZone control.
    '''</summary>
    Protected WithEvents ddTimeZone As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''imgupdateOrganization control.
    '''</summary>
    Protected WithEvents imgupdateOrganization As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''lblupdateOrganization control.
    '''</summary>
    Protected WithEvents lblupdateOrganization As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LabEnablePasswordComplexity control.
    '''</summary>
    Protected WithEvents LabEnablePasswordComplexity As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''chkEnablePasswordComplexity control.
    '''</summary>
    Protected WithEvents chkEnablePasswordComplexity As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''LabLockSubmittedRecords control.
    '''</summary>
    Protected WithEvents LabLockSubmittedRecords As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''chkLockSubmittedRecords control.
    '''</summary>
    Protected WithEvents chkLockSubmittedRecords As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''LabLockInApprovalApprovedRecords control.
    '''</summary>
    Protected WithEvents LabLockInApprovalApprovedRecords As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''chkLockInApprovalApprovedRecords control.
    '''</summary>
    Protected WithEvents chkLockInApprovalApprovedRecords As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''LabUseElectronicSignature control.
    '''</summary>
    Protected WithEvents LabUseElectronicSignature As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''chkUseElectronicSignature control.
    '''</summary>
    Protected WithEvents chkUseElectronicSignature As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''LabShowAdditionalDepartmentInformationInEmployee control.
    '''</summary>
    Protected WithEvents LabShowAdditionalDepartmentInformationInEmployee As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''chkShowAdditionalDepartmentInformationInEmployee control.
    '''</summary>
    Protected WithEvents chkShowAdditionalDepartmentInformationInEmployee As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''LabShowEmployeeNameWithCode control.
    '''</summary>
    Protected WithEvents LabShowEmployeeNameWithCode As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''chkShowEmployeeNameWithCode control.
    '''</summary>
    Protected WithEvents chkShowEmployeeNameWithCode As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''LabShowDisableEmployeesInReport control.
    '''</summary>
    Protected WithEvents LabShowDisableEmployeesInReport As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''chkShowDisableEmployeesInReport control.
    '''</summary>
    Protected WithEvents chkShowDisableEmployeesInReport As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''LabPasswordExpiryPeriod control.
    '''</summary>
    Protected WithEvents LabPasswordExpiryPeriod As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtPasswordExpiryPeriod control.
    '''</summary>
    Protected WithEvents txtPasswordExpiryPeriod As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''CvPasswordExpiryPeriod control.
    '''</summary>
    Protected WithEvents CvPasswordExpiryPeriod As Global.System.Web.UI.WebControls.CompareValidator

    '''<summary>
    '''LabSessionTimeOut control.
    '''</summary>
    Protected WithEvents LabSessionTimeOut As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtSessionTimeOut control.
    '''</summary>
    Protected WithEvents txtSessionTimeOut As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''CvSessionTimeOut control.
    '''</summary>
    Protected WithEvents CvSessionTimeOut As Global.System.Web.UI.WebControls.CompareValidator

    '''<summary>
    '''LabPageSize control.
    '''</summary>
    Protected WithEvents LabPageSize As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ddPageSize control.
    '''</summary>
    Protected WithEvents ddPageSize As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''LabCurrencySymb control.
    '''</summary>
    Protected WithEvents LabCurrencySymb As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ddCurrencySymb control.
    '''</summary>
    Protected WithEvents ddCurrencySymb As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''LabFromEmailAddress control.
    '''</summary>
    Protected WithEvents LabFromEmailAddress As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtFromEmailAddress control.
    '''</summary>
    Protected WithEvents txtFromEmailAddress As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''LabStandardandFormat control.
    '''</summary>
    Protected WithEvents LabStandardandFormat As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ddStandardandFormat control.
    '''</summary>
    Protected WithEvents ddStandardandFormat As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''LabCompanyLogo control.
    '''</summary>
    Protected WithEvents LabCompanyLogo As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''afuLogoPicture control.
    '''</summary>
    Protected WithEvents afuLogoPicture As Global.AjaxControlToolkit.AsyncFileUpload

    '''<summary>
    '''lblLimitExceed control.
    '''</summary>
    Protected WithEvents lblLimitExceed As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LabShowCompanyOwnLogoInformation control.
    '''</summary>
    Protected WithEvents LabShowCompanyOwnLogoInformation As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''chkShowCompanyOwnLogo control.
    '''</summary>
    Protected WithEvents chkShowCompanyOwnLogo As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''btnGeneralPreferences control.
    '''</summary>
    Protected WithEvents btnGeneralPreferences As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''LabGeneralPreferences control.
    '''</summary>
    Protected WithEvents LabGeneralPreferences As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LabShowProjectNameForInvoiceReport control.
    '''</summary>
    Protected WithEvents LabShowProjectNameForInvoiceReport As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''chkShowProjectNameInInvoiceReport control.
    '''</summary>
    Protected WithEvents chkShowProjectNameInInvoiceReport As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''LabShowBillingRateForInvoiceReport control.
    '''</summary>
    Protected WithEvents LabShowBillingRateForInvoiceReport As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''chkShowBillingRateInInvoiceReport control.
    '''</summary>
    Protected WithEvents chkShowBillingRateInInvoiceReport As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''LabShowEntryDateInInvoiceReport control.
    '''</summary>
    Protected WithEvents LabShowEntryDateInInvoiceReport As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''chkShowEntryDateInInvoiceReport control.
    '''</summary>
    Protected WithEvents chkShowEntryDateInInvoiceReport As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''LabShowEmployeeNameInInvoiceReport control.
    '''</summary>
    Protected WithEvents LabShowEmployeeNameInInvoiceReport As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''chkShowEmployeeNameInInvoiceReport control.
    '''</summary>
    Protected WithEvents chkShowEmployeeNameInInvoiceReport As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''LabShowWorkTypeInInvoiceDescription control.
    '''</summary>
    Protected WithEvents LabShowWorkTypeInInvoiceDescription As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtTimesheetPeriodsOverdue control.
    '''</summary>
    Protected WithEvents txtTimesheetPeriodsOverdue As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''CvTimesheetPeriodsOverdue control.
    '''</summary>
    Protected WithEvents CvTimesheetPeriodsOverdue As Global.System.Web.UI.WebControls.CompareValidator

    '''<summary>
    '''LabTimeEntryHoursFormat control.
    '''</summary>
    Protected WithEvents LabTimeEntryHoursFormat As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ddTimeEntryHoursFormat control.
    '''</summary>
    Protected WithEvents ddTimeEntryHoursFormat As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''LabTimeEntryClockFormat control.
    '''</summary>
    Protected WithEvents LabTimeEntryClockFormat As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ddTimeEntryClockFormat control.
    '''</summary>
    Protected WithEvents ddTimeEntryClockFormat As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''LabShowAdditionalTaskInformationTypeinTimesheet control.
    '''</summary>
    Protected WithEvents LabShowAdditionalTaskInformationTypeinTimesheet As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ddShowAdditionalTaskInformationTypeinTimesheet control.
    '''</summary>
    Protected WithEvents ddShowAdditionalTaskInformationTypeinTimesheet As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''LabShowAdditionalProjectInformationTypeinTimesheet control.
    '''</summary>
    Protected WithEvents LabShowAdditionalProjectInformationTypeinTimesheet As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ddShowAdditionalProjectInformationTypeinTimesheet control.
    '''</summary>
    Protected WithEvents ddShowAdditionalProjectInformationTypeinTimesheet As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''LabTimeEntryMode control.
    '''</summary>
    Protected WithEvents LabTimeEntryMode As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ddTimeEntryMode control.
    '''</summary>
    Protected WithEvents ddTimeEntryMode As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''LabSortTimesheetBy control.
    '''</summary>
    Protected WithEvents LabSortTimesheetBy As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ddSortTimesheetBy control.
    '''</summary>
    Protected WithEvents ddSortTimesheetBy As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''LabShowCostCenterInTimesheetBy control.
    '''</summary>
    Protected WithEvents LabShowCostCenterInTimesheetBy As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ddShowCostCenterInTimesheetBy control.
    '''</summary>
    Protected WithEvents ddShowCostCenterInTimesheetBy As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''LabTimesheetPrintFooter control.
    '''</summary>
    Protected WithEvents LabTimesheetPrintFooter As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtTimesheetPrintFooter control.
    '''</summary>
    Protected WithEvents txtTimesheetPrintFooter As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''ButTimesheetSetup control.
    '''</summary>
    Protected WithEvents ButTimesheetSetup As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''LabTimesheetSetup control.
    '''</summary>
    Protected WithEvents LabTimesheetSetup As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''tagFormB control.
    '''</summary>
    Protected WithEvents tagFormB As Global.DalmeNex.FormTagB


    ''' <summary>
    ''' This is Nothing until assigned and is not kept between requests. Any resource lookup made
    ''' before it is set, for example while filling labels early in the page lifecycle, fails with a
    ''' NullReferenceException.
    ''' </summary>
    Private rm As System.Resources.ResourceManager
    ''' <summary>
    ''' This is also Nothing until assigned. When a ResourceManager lookup is passed a Nothing
    ''' culture, it falls back to the current thread's UI culture. So leaving ci unset changes which
    ''' language the labels show rather than raising an error.
    ''' </summary>
    Private ci As System.Globalization.CultureInfo

End Class
