Partial Public Class Task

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
    '''upAddIn control.
    '''</summary>
    Protected WithEvents upAddIn As Global.System.Web.UI.UpdatePanel

    '''<summary>
    '''tagFormA control.
    '''</summary>
    Protected WithEvents tagFormA As Global.DalmeNex.FormTagA

    '''<summary>
    '''txtID control.
    '''</summary>
    Protected WithEvents txtID As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''rfvID control.
    '''</summary>
    Protected WithEvents rfvID As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''CvID control.
    '''</summary>
    Protected WithEvents CvID As Global.System.Web.UI.WebControls.CompareValidator

    '''<summary>
    '''LabID control.
    '''</summary>
    Protected WithEvents LabID As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ddMilestone control.
    '''</summary>
    Protected WithEvents ddMilestone As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''rfvMilestone control.
    '''</summary>
    Protected WithEvents rfvMilestone As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''HL_Milestone control.
    '''</summary>
    Protected WithEvents HL_Milestone As Global.System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''txtTaskCode control.
    '''</summary>
    Protected WithEvents txtTaskCode As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtTaskName control.
    '''</summary>
    Protected WithEvents txtTaskName As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''rfvTaskName control.
    '''</summary>
    Protected WithEvents rfvTaskName As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''txtTaskDesciption control.
    '''</summary>
    Protected WithEvents txtTaskDesciption As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''rfvTaskDesciption control.
    '''</summary>
    Protected WithEvents rfvTaskDesciption As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''ddTaskType control.
    '''</summary>
    Protected WithEvents ddTaskType As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''rfvTaskType control.
    '''</summary>
    Protected WithEvents rfvTaskType As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''txtDuration control.
    '''</summary>
    Protected WithEvents txtDuration As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''CvDuration control.
    '''</summary>
    Protected WithEvents CvDuration As Global.System.Web.UI.WebControls.CompareValidator

    '''<summary>
    '''txtCompletedPersentage control.
    '''</summary>
    Protected WithEvents txtCompletedPersentage As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''CvCompletedPersentage control.
    '''</summary>
    Protected WithEvents CvCompletedPersentage As Global.System.Web.UI.WebControls.CompareValidator

    '''<summary>
    '''txtStartDate control.
    '''</summary>
    Protected WithEvents txtStartDate As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''CalendarExtender_StartDate control.
    '''</summary>
    Protected WithEvents CalendarExtender_StartDate As Global.AjaxControlToolkit.CalendarExtender

    '''<summary>
    '''cvStartDate control.
    '''</summary>
    Protected WithEvents cvStartDate As Global.System.Web.UI.WebControls.CompareValidator

    '''<summary>
    '''rfvStartDate control.
    '''</summary>
    Protected WithEvents rfvStartDate As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''txtDueDate control.
    '''</summary>
    Protected WithEvents txtDueDate As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''CalendarExtender_DueDate control.
    '''</summary>
    Protected WithEvents CalendarExtender_DueDate As Global.AjaxControlToolkit.CalendarExtender

    '''<summary>
    '''cvDueDate control.
    '''</summary>
    Protected WithEvents cvDueDate As Global.System.Web.UI.WebControls.CompareValidator

    '''<summary>
    '''rfvDueDate control.
    '''</summary>
    Protected WithEvents rfvDueDate As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''ddTaskStatus control.
    '''</summary>
    Protected WithEvents ddTaskStatus As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''ddPriority control.
    '''</summary>
    Protected WithEvents ddPriority As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''chkAllEmployeeTask control.
    '''</summary>
    Protected WithEvents chkAllEmployeeTask As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''chkAssignedTo control.
    '''</summary>
    Protected WithEvents chkAssignedTo As Global.System.Web.UI.WebControls.CheckBoxList

    '''<summary>
    '''chkCompleted control.
    '''</summary>
    Protected WithEvents chkCompleted As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''chkParentTask control.
    '''</summary>
    Protected WithEvents chkParentTask As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''chkBillable control.
    '''</summary>
    Protected WithEvents chkBillable As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''ddEstimatedCostCurrency control.
    '''</summary>
    Protected WithEvents ddEstimatedCostCurrency As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''txtEstimatedCost control.
    '''</summary>
    Protected WithEvents txtEstimatedCost As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''CvEstimatedCost control.
    '''</summary>
    Protected WithEvents CvEstimatedCost As Global.System.Web.UI.WebControls.CompareValidator

    '''<summary>
    '''txtEstimatedTime control.
    '''</summary>
    Protected WithEvents txtEstimatedTime As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''CvEstimatedTime control.
    '''</summary>
    Protected WithEvents CvEstimatedTime As Global.System.Web.UI.WebControls.CompareValidator

    '''<summary>
    '''ddWorkType control.
    '''</summary>
    Protected WithEvents ddWorkType As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''lbtnBillingHistory control.
    '''</summary>
    Protected WithEvents lbtnBillingHistory As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''ddEmployeeRateCurrency control.
    '''</summary>
    Protected WithEvents ddEmployeeRateCurrency As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''txtEmployeeRate control.
    '''</summary>
    Protected WithEvents txtEmployeeRate As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''CvEmployeeRate control.
    '''</summary>
    Protected WithEvents CvEmployeeRate As Global.System.Web.UI.WebControls.CompareValidator

    '''<summary>
    '''ddBillingRateCurrency control.
    '''</summary>
    Protected WithEvents ddBillingRateCurrency As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''txtBillingRate control.
    '''</summary>
    Protected WithEvents txtBillingRate As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''CvBillingRate control.
    '''</summary>
    Protected WithEvents CvBillingRate As Global.System.Web.UI.WebControls.CompareValidator

    '''<summary>
    '''txtBillingRateStartDate control.
    '''</summary>
    Protected WithEvents txtBillingRateStartDate As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''CalendarExtender_BillingRateStartDate control.
    '''</summary>
    Protected WithEvents CalendarExtender_BillingRateStartDate As Global.AjaxControlToolkit.CalendarExtender

    '''<summary>
    '''cvBillingRateStartDate control.
    '''</summary>
    Protected WithEvents cvBillingRateStartDate As Global.System.Web.UI.WebControls.CompareValidator

    '''<summary>
    '''txtBillingRateEndDate control.
    '''</summary>
    Protected WithEvents txtBillingRateEndDate As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''CalendarExtender_BillingRateEndDate control.
    '''</summary>
    Protected WithEvents CalendarExtender_BillingRateEndDate As Global.AjaxControlToolkit.CalendarExtender

    '''<summary>
    '''cvBillingRateEndDate control.
    '''</summary>
    Protected WithEvents cvBillingRateEndDate As Global.System.Web.UI.WebControls.CompareValidator

    '''<summary>
    '''radStatus control.
    '''</summary>
    Protected WithEvents radStatus As Global.System.Web.UI.WebControls.RadioButtonList

    '''<summary>
    '''rfvStatusId control.
    '''</summary>
    Protected WithEvents rfvStatusId As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''txtParentTask control.
    '''</summary>
    Protected WithEvents txtParentTask As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''tvParentTask control.
    '''</summary>
    Protected WithEvents tvParentTask As Global.System.Web.UI.WebControls.TreeView

    '''<summary>
    '''btnSaveMore control.
    '''</summary>
    Protected WithEvents btnSaveMore As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''imgSave control.
    '''</summary>
    Protected WithEvents imgSave As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnWizardSave control.
    '''</summary>
    Protected WithEvents btnWizardSave As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''imgupdate control.
    '''</summary>
    Protected WithEvents imgupdate As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''imgDelete control.
    '''</summary>
    Protected WithEvents imgDelete As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnCancel control.
    '''</summary>
    Protected WithEvents btnCancel As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''LabParentTask control.
    '''</summary>
    Protected WithEvents LabParentTask As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''tagFormB control.
    '''</summary>
    Protected WithEvents tagFormB As Global.DalmeNex.FormTagB

    '''<summary>
    '''tagFormC control.
    '''</summary>
    Protected WithEvents tagFormC As Global.DalmeNex.FormTagC

    '''<summary>
    '''upSearch control.
    '''</summary>
    Protected WithEvents upSearch As Global.System.Web.UI.UpdatePanel

    '''<summary>
    '''txtSearch control.
    '''</summary>
    Protected WithEvents txtSearch As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''btnSearch control.
    '''</summary>
    Protected WithEvents btnSearch As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnExcel control.
    '''</summary>
    Protected WithEvents btnExcel As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''btnWord control.
    '''</summary>
    Protected WithEvents btnWord As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''btnPDF control.
    '''</summary>
    Protected WithEvents btnPDF As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''btnCSV control.
    '''</summary>
    Protected WithEvents btnCSV As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''upGrid control.
    '''</summary>
    Protected WithEvents upGrid As Global.System.Web.UI.UpdatePanel

    '''<summary>
    '''Grd control.
    '''</summary>
    Protected WithEvents Grd As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''lblNoRecordMessage control.
    '''</summary>
    Protected WithEvents lblNoRecordMessage As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''btnback control.
    '''</summary>
    Protected WithEvents btnback As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnAdd control.
    '''</summary>
    Protected WithEvents btnAdd As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''FormTagD control.
    '''</summary>
    Protected WithEvents FormTagD As Global.DalmeNex.FormTagD
End Class
