' Shows a page for importing and exporting account data. It fills its choices only on the first
' load: file types, data sources, projects, employees, and today's start and due dates. Every
' request first requires a session object type and reads the session culture. For any culture
' other than en-US, it loads a resource manager and localizes the validator and button texts. The
' current account's project setup is loaded on each request, and the update label is hidden at the
' end of every load. Russian labels are written directly in code, but only when the culture is
' ru-RU.
Imports System
Imports System.Data
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Globalization
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.HttpContext
Imports System.Resources

Partial Public Class AccountImportExport
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Declarations for the server controls in the page markup, bound by their IDs, so renaming one
    ''' here or in the markup breaks the binding.
    ''' </summary>
    Protected WithEvents hd As Global.System.Web.UI.HtmlControls.HtmlHead
    Protected WithEvents frm As Global.System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents ToolkitScriptManager1 As Global.AjaxControlToolkit.ToolkitScriptManager
    Protected WithEvents panelUpdateProgress As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents UpdateProg1 As Global.System.Web.UI.UpdateProgress
    Protected WithEvents ModalProgress As Global.AjaxControlToolkit.ModalPopupExtender
    Protected WithEvents tagStartTags As Global.DalmeNex.StartTags
    Protected WithEvents tagMenu As Global.DalmeNex.MenuTag
    Protected WithEvents tagLeftMenu1 As Global.DalmeNex.LeftMenu
    Protected WithEvents tagHeader As Global.DalmeNex.HeaderTag
    Protected WithEvents tagNavigation As Global.DalmeNex.NavigationTag
    Protected WithEvents tagFormA As Global.DalmeNex.FormTagA
    Protected WithEvents labImportExport As Global.System.Web.UI.WebControls.Label
    Protected WithEvents radImportExport As Global.System.Web.UI.WebControls.RadioButtonList
    Protected WithEvents labFileType As Global.System.Web.UI.WebControls.Label
    Protected WithEvents radFileType As Global.System.Web.UI.WebControls.RadioButtonList
    Protected WithEvents LabDataSource As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ddDataSource As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents PanelProject As Global.System.Web.UI.UpdatePanel
    Protected WithEvents LabProject As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ddProject As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents PanelEmployee As Global.System.Web.UI.UpdatePanel
    Protected WithEvents LabStartDate As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtStartDate As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CalendarExtender_StartDate As Global.AjaxControlToolkit.CalendarExtender
    Protected WithEvents cvStartDate As Global.System.Web.UI.WebControls.CompareValidator
    Protected WithEvents rfvStartDate As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents LabDueDate As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtDueDate As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CalendarExtender_DueDate As Global.AjaxControlToolkit.CalendarExtender
    Protected WithEvents Comparevalidator1 As Global.System.Web.UI.WebControls.CompareValidator
    Protected WithEvents Requiredfieldvalidator_txtDueDate As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents LabEmployee As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ddEmployee As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents PanelApproval As Global.System.Web.UI.UpdatePanel
    Protected WithEvents LabBillingType As Global.System.Web.UI.WebControls.Label
    Protected WithEvents radBillingType As Global.System.Web.UI.WebControls.RadioButtonList
    Protected WithEvents LabBillingType1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents radApprovalType As Global.System.Web.UI.WebControls.RadioButtonList
    Protected WithEvents PanelUploadFile As Global.System.Web.UI.UpdatePanel
    Protected WithEvents Labmppfile As Global.System.Web.UI.WebControls.Label
    Protected WithEvents valUpTest As Global.System.Web.UI.WebControls.RegularExpressionValidator
    Protected WithEvents PanelImportFileForQuickBook As Global.System.Web.UI.UpdatePanel
    Protected WithEvents LabExcelfile As Global.System.Web.UI.WebControls.Label
    Protected WithEvents FileUpload1 As Global.System.Web.UI.WebControls.FileUpload
    Protected WithEvents RegularExpressionValidator1 As Global.System.Web.UI.WebControls.RegularExpressionValidator
    Protected WithEvents PanelImportFileForCSV As Global.System.Web.UI.UpdatePanel
    Protected WithEvents LabCSVFile As Global.System.Web.UI.WebControls.Label
    Protected WithEvents FileUpload2 As Global.System.Web.UI.WebControls.FileUpload
    Protected WithEvents RegularExpressionValidator2 As Global.System.Web.UI.WebControls.RegularExpressionValidator
    Protected WithEvents btnProceed As Global.System.Web.UI.WebControls.Button
    Protected WithEvents LabUpdate As Global.System.Web.UI.WebControls.Label
    Protected WithEvents tagFormB As Global.DalmeNex.FormTagB

    Dim text As String = ""
    Dim objProjectforMS As New TTS.Project
    Dim objTasks As New TTS.Tasks
    Dim objProjects As New TTS.Projects
    Dim objTaskBillingHistorys As New TTS.TaskBillingRateHistorys
    Dim objProjectMilestones As New TTS.ProjectMilestones
    Dim objProjectMilestone As New TTS.ProjectMilestone
    ''' <summary>
    ''' Replaced on every load with the setup found for the signed-in employee's account, so the
    ''' instance created here is not the one later code sees.
    ''' </summary>
    Public objProjectSetup As New TTS.ProjectSetup
    Public objProjectSetups As New TTS.ProjectSetups
    Dim objClients As New TTS.Clients
    Dim objDepartments As New TTS.Departments
    Dim FileName As String
    Dim objEmployees As New TTS.Employees
    ''' <summary>
    ''' rm and ci are set only when the session culture is not en-US, and every shown use of them
    ''' sits inside such a check.
    ''' </summary>
    Dim rm As ResourceManager
    Dim ci As CultureInfo

    'Page Load

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' A missing session object type sends the user to Login.aspx, and Response.End stops the
        ' rest of this handler from running on that request.
        If Session("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If
        Page.Culture = Session("ses_Language_Culture").ToString()
        ' The session value is compared late-bound as an object, so a culture such as fr-FR also
        ' takes this branch.
        If Session("ses_Language_Culture") <> "en-US" Then
            System.Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo(Session("ses_Language_Culture").ToString)
            ' rm and ci must be set before LoadLanguageSrting runs, because that method reads
            ' both.
            rm = New ResourceManager("BraveTra.Lang", System.Reflection.Assembly.Load("BraveTra"))
            ci = System.Threading.Thread.CurrentThread.CurrentCulture
            LoadLanguageSrting()
        End If
        objProjectSetup = objProjectSetups.GetById(Session("ses_objEmployee").AccountId.ToString)
        LoadTag()
        ' Registered on every request, postbacks included, so the responsive-table script runs
        ' again after each partial or full render.
        ScriptManager.RegisterClientScriptBlock(Me.Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)
        If Not IsPostBack Then
            ' Multipart encoding is needed so the file upload controls post the file contents and
            ' not just the field values.
            Page.Form.Attributes.Add("enctype", "multipart/form-data")
            ' This local variable hides the field of the same name and takes the control found by
            ' its ID.
            Dim tagNavigation As NavigationTag = DirectCast(Page.FindControl("tagNavigation"), NavigationTag)
            With tagNavigation
                If Session("ses_Language_Culture") <> "en-US" Then
                    ' Any non-en-US culture gets the localized link text, but only ru-RU gets
                    ' localized menu text below. For example, with fr-FR the link comes from the
                    ' resources while the menu and labels keep their English text.
                    .AddLink(rm.GetString("ImportExport", ci), "AccountImportExport.aspx")
                Else
                    .AddLink("Import & Export", "AccountImportExport.aspx")
                End If
            End With
            Dim tagMenu As MenuTag = DirectCast(Page.FindControl("tagMenu"), MenuTag)
            With tagMenu
                ' A fixed identifier handed to the menu control, which it uses to pick the menu
                ' entry for this page.
                .strMenuId = "b4bd36ad-78d6-4efb-a97b-3130a279136e"
                If Session("ses_Language_Culture") = "ru-RU" Then
                    .strMenuItem = rm.GetString("ApplicationSetup", ci)
                    .strMenuSub = rm.GetString("ImportExport", ci)
                    labImportExport.Text = rm.GetString("ImportExport", ci)
                    ' These Russian texts are written directly in code rather than read from the
                    ' resource manager, so other cultures never reach them.
                    labFileType.Text = "Тип Файла"
                    LabDataSource.Text = "Источник Данных"
                    LabProject.Text = "проект"
                    LabStartDate.Text = "Дата Начала"
                    LabDueDate.Text = "должное Дата"
                    LabEmployee.Text = "сотрудник"
                    LabBillingType.Text = "Тип счета"
                    LabBillingType1.Text = "Тип счета"
                    Labmppfile.Text = "файл MPP"
                    LabExcelfile.Text = "Файл Excel"
                    LabCSVFile.Text = "CSV-файл"

                Else
                    .strMenuItem = "Application Setup"
                    .strMenuSub = "Import  & Export"
                End If
            End With
            ' Lists and dropdowns are filled only on the first load, so their selections survive
            ' postbacks.
            FillFileTypeRadioList()
            FillDataSourceRadioList()
            ProjectDropDown()
            EmployeeDropDown()
            txtStartDate.Text = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue)).ToShortDateString()
            txtDueDate.Text = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue)).ToShortDateString()
            HandlingUpdatePanels()
        End If
        ' Hidden on every request after everything else in the load, so any code that shows the
        ' update message must run later in the same request.
        LabUpdate.Visible = False
    End Sub

    ''' <summary>
    ''' Replaces the validator, button and update-label texts with resource strings for the current
    ''' culture. It is called only from Page_Load, right after rm and ci are set, and an unset rm
    ''' here would fail.
    ''' </summary>
    Private Sub LoadLanguageSrting()
        cvStartDate.Text = rm.GetString("InvalidDate", ci)
        rfvStartDate.Text = rm.GetString("RequiredFiled", ci)
        Comparevalidator1.Text = rm.GetString("StartEndDateValidation", ci)
        Requiredfieldvalidator_txtDueDate.Text = rm.GetString("RequiredFiled", ci)
        valUpTest.Text = rm.GetString("MPPFile", ci)
        RegularExpressionValidator1.Text = rm.GetString("ExcelFile", ci)
        RegularExpressionValidator2.Text = rm.GetString("CSVFile", ci)
        btnProceed.Text = rm.GetString("ProceedMessage", ci)
        LabUpdate.Text = rm.GetString("UpdateMessage", ci)
        LabUpdate.ToolTip = rm.GetString("UpdateMessage", ci)
    End Sub


End Class
