Partial Public Class TimesheetStartTimer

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
    '''tagStartTags control.
    '''</summary>
    Protected WithEvents tagStartTags As Global.DalmeNex.StartTags

    '''<summary>
    '''tagHeader control.
    '''</summary>
    Protected WithEvents tagHeader As Global.DalmeNex.HeaderTag

    '''<summary>
    '''tagFormA control.
    '''</summary>
    Protected WithEvents tagFormA As Global.DalmeNex.FormTagA

    '''<summary>
    '''ddClients control.
    '''</summary>
    Protected WithEvents ddClients As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''ddProjects control.
    '''</summary>
    Protected WithEvents ddProjects As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''ddTasks control.
    '''</summary>
    Protected WithEvents ddTasks As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''rfvddTask control.
    '''</summary>
    Protected WithEvents rfvddTask As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''txtDate control.
    '''</summary>
    Protected WithEvents txtDate As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''rfvTimeEntryDate control.
    '''</summary>
    Protected WithEvents rfvTimeEntryDate As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''cvTimeEntryDate control.
    '''</summary>
    Protected WithEvents cvTimeEntryDate As Global.System.Web.UI.WebControls.CompareValidator

    '''<summary>
    '''txtStartTime control.
    '''</summary>
    Protected WithEvents txtStartTime As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtEndTime control.
    '''</summary>
    Protected WithEvents txtEndTime As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtTotalTime control.
    '''</summary>
    Protected WithEvents txtTotalTime As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''HF1 control.
    '''</summary>
    Protected WithEvents HF1 As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''DateTimer control.
    '''</summary>
    Protected WithEvents DateTimer As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Hidden control.
    '''</summary>
    Protected WithEvents Hidden As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''HiddenForInterval control.
    '''</summary>
    Protected WithEvents HiddenForInterval As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''btnStartTimer control.
    '''</summary>
    Protected WithEvents btnStartTimer As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnPausingTheTimer control.
    '''</summary>
    Protected WithEvents btnPausingTheTimer As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''btnEndTimer control.
    '''</summary>
    Protected WithEvents btnEndTimer As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnClose control.
    '''</summary>
    Protected WithEvents btnClose As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''labNoTaskFound control.
    '''</summary>
    Protected WithEvents labNoTaskFound As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''tagFormB control.
    '''</summary>
    Protected WithEvents tagFormB As Global.DalmeNex.FormTagB
End Class
