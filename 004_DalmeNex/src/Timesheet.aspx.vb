' Declares the server side of a timesheet page. It holds references to the page's controls, a set
' of TTS business objects, and SQL fragments for reading timesheet detail rows together with a
' status name. ASP.NET builds a new Page instance for every request, so each field here starts
' again from its initializer on every postback. Anything that must survive between requests has to
' be restored from view state, the controls, or the data layer.
Imports System.Data
Imports TTS
Imports System.Data.SqlClient
Partial Public Class Timesheet
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Each control is declared WithEvents, so event handlers in this class can attach to it with a
    ''' Handles clause instead of being wired up by hand.
    ''' </summary>
    Protected WithEvents hd As Global.System.Web.UI.HtmlControls.HtmlHead
    Protected WithEvents frm As Global.System.Web.UI.HtmlControls.HtmlForm
    ''' <summary>
    ''' The AjaxControlToolkit extenders on the page, such as the calendar and modal popup
    ''' extenders, need this script manager to be present to render their client script.
    ''' </summary>
    Protected WithEvents ToolkitScriptManager1 As Global.AjaxControlToolkit.ToolkitScriptManager
    Protected WithEvents panelUpdateProgress As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents UpdateProg1 As Global.System.Web.UI.UpdateProgress
    Protected WithEvents ModalProgress As Global.AjaxControlToolkit.ModalPopupExtender
    Protected WithEvents tagStartTags As Global.DalmeNex.StartTags
    Protected WithEvents tagMenu As Global.DalmeNex.MenuTag
    Protected WithEvents tagLeftMenu1 As Global.DalmeNex.LeftMenu
    Protected WithEvents tagHeader As Global.DalmeNex.HeaderTag
    Protected WithEvents tagNavigation As Global.DalmeNex.NavigationTag
    ''' <summary>
    ''' Controls inside an UpdatePanel can refresh through a partial postback, but the full page
    ''' lifecycle still runs on the server for that request.
    ''' </summary>
    Protected WithEvents upAdd As Global.System.Web.UI.UpdatePanel
    Protected WithEvents btnDayView As Global.System.Web.UI.WebControls.Button
    Protected WithEvents btnPeriods As Global.System.Web.UI.WebControls.Button
    Protected WithEvents btnSave As Global.System.Web.UI.WebControls.Button
    Protected WithEvents btnSubmit As Global.System.Web.UI.WebControls.Button
    Protected WithEvents btnUnSubmit As Global.System.Web.UI.WebControls.Button
    Protected WithEvents btnStartTimer As Global.System.Web.UI.WebControls.Button
    Protected WithEvents btnAudit As Global.System.Web.UI.WebControls.Button
    Protected WithEvents HLPreferences As Global.System.Web.UI.WebControls.HyperLink
    Protected WithEvents ddEmployee As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents rfvEmployee As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents imgPrev As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents labDate As Global.System.Web.UI.WebControls.Label
    Protected WithEvents imgNext As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents txtTimeEntryDate As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CalendarExtender_TimeEntryDate As Global.AjaxControlToolkit.CalendarExtender
    Protected WithEvents rfvTimeEntryDate As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents cvTimeEntryDate As Global.System.Web.UI.WebControls.CompareValidator
    Protected WithEvents ddTimesheetStatus As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtTotalHours As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtDescription As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents upGrid As Global.System.Web.UI.UpdatePanel
    Protected WithEvents btnAddRow As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents Grd As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents btnSaveDown As Global.System.Web.UI.WebControls.Button
    Protected WithEvents btnSubmitDown As Global.System.Web.UI.WebControls.Button
    Protected WithEvents btnUnSubmitDown As Global.System.Web.UI.WebControls.Button
    Protected WithEvents btnDelete As Global.System.Web.UI.WebControls.Button
    Protected WithEvents txtCopyDate As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents labCopyDate As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ce_CopyDate As Global.AjaxControlToolkit.CalendarExtender
    Protected WithEvents cv__CopyDate As Global.System.Web.UI.WebControls.CompareValidator
    Protected WithEvents btnCopy As Global.System.Web.UI.WebControls.Button
    Protected WithEvents btnPrint As Global.System.Web.UI.WebControls.Button

    '==============================Include functional API========================================
    Dim GeneralPreferences As New TTS.GeneralPreferences
    ''' <summary>
    ''' These business objects are created fresh with every page instance, so no state is carried
    ''' over between requests through them.
    ''' </summary>
    Dim GeneralPreferencess As New TTS.GeneralPreferencess
    Dim objTimesheet As New TTS.Timesheet
    Dim objTimesheets As New TTS.Timesheets
    Dim objTimesheetDetail As New TTS.TimesheetDetail
    Dim objTimesheetDetails As New TTS.TimesheetDetails
    ''' <summary>
    ''' These fields are Public rather than private, so code blocks in the page markup can reach
    ''' them as well as this class.
    ''' </summary>
    Public objTimesheetSetup As New TTS.TimesheetSetup
    Public objTimesheetSetups As New TTS.TimesheetSetups
    Dim objTimesheetDetailTimes As New TTS.TimesheetDetailTimes
    Public objWorkingDayType As New TTS.WorkingDayType
    ''' <summary>
    ''' Starts as an empty string on each request until code sets a timesheet id.
    ''' </summary>
    Dim strTimesheetId As String = ""
    Dim objTimesheetDetailApprovals As New TTS.TimesheetDetailApprovals
    '===========================================================================================
    Dim columnLimit As Integer = 11
    Dim bSetStatusEnabeDisable As Boolean = True
    ''' <summary>
    ''' A new, empty DataTable with no columns is created for each page instance.
    ''' </summary>
    Dim dt As New DataTable
    ''' <summary>
    ''' Column list for a query on tblTimesheetDetail. The status name comes from tblStatus under
    ''' the alias StatusName, and the raw StatusId is kept beside it.
    ''' </summary>
    Dim strField() As String = {"tblTimesheetDetail.TimesheetDetailId", "tblTimesheetDetail.TimesheetId", "tblTimesheetDetail.ClientId", _
                                "tblTimesheetDetail.ProjectId", "tblTimesheetDetail.TaskId", "tblTimesheetDetail.CostCenterId", _
                                "tblTimesheetDetail.WorkTypeId", "tblTimesheetDetail.AbsenceTypeId", "tblStatus.Name as StatusName", "tblTimesheetDetail.StatusId"}
    ''' <summary>
    ''' A LEFT OUTER JOIN keeps every detail row even when its StatusId has no match in tblStatus.
    ''' In that case StatusName comes back as NULL and is not dropped from the result.
    ''' </summary>
    Dim strJoin() As String = {" LEFT OUTER JOIN tblStatus on tblTimesheetDetail.StatusId = tblStatus.StatusId"}
    Dim strSource As String = ""
    Dim days As Integer = 7

    ''' <summary>
    ''' The body is empty. The base Page constructor runs first, and then the field initializers
    ''' above run before control returns to the caller.
    ''' </summary>
    Public Sub New()
    End Sub

End Class
