Partial Public Class Location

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
    '''labIDs control.
    '''</summary>
    Protected WithEvents labIDs As Global.System.Web.UI.WebControls.Label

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
    '''LabStatus control.
    '''</summary>
    Protected WithEvents LabStatus As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''radStatus control.
    '''</summary>
    Protected WithEvents radStatus As Global.System.Web.UI.WebControls.RadioButtonList

    '''<summary>
    '''rfvStatusId control.
    '''</summary>
    Protected WithEvents rfvStatusId As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''btnSaveMore control.
    '''</summary>
    Protected WithEvents btnSaveMore As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''imgSave control.
    '''</summary>
    Protected WithEvents imgSave As Global.System.Web.UI.WebControls.Button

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
