Option Strict On
Option Explicit On


Partial Public Class Preference
    Inherits System.Web.UI.Page

    '''<summary>
    '''chkShowWorkTypeInInvoiceDescription control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkShowWorkTypeInInvoiceDescription As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''LabRoundOffTaxValueInInvoice control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LabRoundOffTaxValueInInvoice As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''chkRoundOffTaxValueInInvoice control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkRoundOffTaxValueInInvoice As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''LabInvoiceNoPrefix control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LabInvoiceNoPrefix As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtInvoiceNoPrefix control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtInvoiceNoPrefix As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''LabInvoiceBillingType control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LabInvoiceBillingType As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ddInvoiceBillingType control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddInvoiceBillingType As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''LabInvoiceFooter control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LabInvoiceFooter As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtInvoiceFooter control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtInvoiceFooter As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''btnInvoiceSetup control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnInvoiceSetup As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''LabInvoiceSetup control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LabInvoiceSetup As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LabShowProjectNameForTask control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LabShowProjectNameForTask As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''chkShowProjectNameInTask control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkShowProjectNameInTask As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''LabShowClientNameForTask control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LabShowClientNameForTask As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''chkShowClientNameInTask control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkShowClientNameInTask As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''LabSortTaskBy control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LabSortTaskBy As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ddSortTaskBy control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddSortTaskBy As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''BtnTaskSetup control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents BtnTaskSetup As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''LabTaskSetup control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LabTaskSetup As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LabAutoGenerateProjectCode control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LabAutoGenerateProjectCode As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''chkAutoGenerateProjectCode control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkAutoGenerateProjectCode As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''LabShowCompletedProjectInProjectList control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LabShowCompletedProjectInProjectList As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''chkShowCompletedProjectInProjectList control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkShowCompletedProjectInProjectList As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''LabShowClientDepartmentInProject control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LabShowClientDepartmentInProject As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''chkShowClientDepartmentInProject control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkShowClientDepartmentInProject As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''LabIncludeCurrentYearInProjectCode control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LabIncludeCurrentYearInProjectCode As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''chkIncludeCurrentYearInProjectCode control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkIncludeCurrentYearInProjectCode As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''LabAutomaticallyIncludeAdministratorInProjectTeam control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LabAutomaticallyIncludeAdministratorInProjectTeam As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''chkAutomaticallyIncludeAdministratorInProjectTeam control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkAutomaticallyIncludeAdministratorInProjectTeam As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''LabShowDisableProjectInReport control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LabShowDisableProjectInReport As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''chkShowDisableProjectInReport control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkShowDisableProjectInReport As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''LabProjectTemplateMandatory control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LabProjectTemplateMandatory As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''chkProjectTemplateMandatory control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkProjectTemplateMandatory As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''LabProjectCodePrefix control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LabProjectCodePrefix As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtProjectCodePrefix control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtProjectCodePrefix As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''BtnProjectSetup control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents BtnProjectSetup As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''LabProjectSetup control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LabProjectSetup As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LabShowProjectForTimeOff control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LabShowProjectForTimeOff As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''chkShowProjectForTimeOff control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkShowProjectForTimeOff As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''LabShowTimeOffType control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LabShowTimeOffType As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ddShowTimeOffType control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddShowTimeOffType As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''ButTimeOffSetup control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ButTimeOffSetup As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''LabTimeOffSetup control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LabTimeOffSetup As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LabShowClientForExpenseSheet control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LabShowClientForExpenseSheet As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''chkShowClientInExpenseSheet control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkShowClientInExpenseSheet As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''LabShowTaskForExpenseSheet control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LabShowTaskForExpenseSheet As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''chkShowTaskinExpenseSheet control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkShowTaskinExpenseSheet As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''LabExpenseSheetPrintFooter control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LabExpenseSheetPrintFooter As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtExpenseSheetPrintFooter control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtExpenseSheetPrintFooter As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''ButExpenseSetup control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ButExpenseSetup As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''LabExpenseSetup control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LabExpenseSetup As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LabUseGeoMap control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LabUseGeoMap As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''chckGeoMap control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chckGeoMap As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''LabShowClockStartEnd control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LabShowClockStartEnd As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''chkShowClockStartEnd control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkShowClockStartEnd As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''LabShowClientinTimesheet control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LabShowClientinTimesheet As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''chkShowClientinTimesheet control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkShowClientinTimesheet As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''LabShowDescriptioninWeekView control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LabShowDescriptioninWeekView As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''chkShowDescriptioninWeekView control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkShowDescriptioninWeekView As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''LabShowCompletedProjectinTimesheet control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LabShowCompletedProjectinTimesheet As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''chkShowCompletedProjectinTimesheet control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkShowCompletedProjectinTimesheet As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''LabShowCompletedTaskinTimeSheet control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LabShowCompletedTaskinTimeSheet As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''chkShowCompletedTaskinTimeSheet control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkShowCompletedTaskinTimeSheet As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''LabShowWorkTypeinTimeSheet control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LabShowWorkTypeinTimeSheet As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''chkShowWorkTypeinTimeSheet control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkShowWorkTypeinTimeSheet As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''LabShowCostCenterinTimeSheet control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LabShowCostCenterinTimeSheet As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''chkShowCostCenterinTimeSheet control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkShowCostCenterinTimeSheet As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''LabShowTimeOffinTimesheet control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LabShowTimeOffinTimesheet As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''chkShowTimeOffinTimesheet control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkShowTimeOffinTimesheet As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''LabShowCopyTimesheetButton control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LabShowCopyTimesheetButton As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''chkShowCopyTimesheetButton control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkShowCopyTimesheetButton As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''LabShowCopyActivitiesButtonInTimesheet control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LabShowCopyActivitiesButtonInTimesheet As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''chkShowCopyActivitiesButtonInTimesheet control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkShowCopyActivitiesButtonInTimesheet As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''LabEnableOfflineTimesheet control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LabEnableOfflineTimesheet As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''chkEnableOfflineTimesheet control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkEnableOfflineTimesheet As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''LabShowAllinApprovalPopup control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LabShowAllinApprovalPopup As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''chkShowAllinApprovalPopup control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkShowAllinApprovalPopup As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''LabShowTaskPercentageInTimesheet control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LabShowTaskPercentageInTimesheet As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''chkShowTaskPercentageInTimesheet control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkShowTaskPercentageInTimesheet As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''LabCalculateTaskPercentageAutomatically control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LabCalculateTaskPercentageAutomatically As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''chkCalculateTaskPercentageAutomatically control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkCalculateTaskPercentageAutomatically As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''LabNumberOfBlankRowsinTimesheet control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LabNumberOfBlankRowsinTimesheet As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtNumberOfBlankRowsinTimesheet control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtNumberOfBlankRowsinTimesheet As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''CvNumberOfBlankRowsinTimesheet control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents CvNumberOfBlankRowsinTimesheet As Global.System.Web.UI.WebControls.CompareValidator

    '''<summary>
    '''LabTimesheetPeriodsOverdue control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LabTimesheetPeriodsOverdue As Global.System.Web.UI.WebControls.Label
End Class
