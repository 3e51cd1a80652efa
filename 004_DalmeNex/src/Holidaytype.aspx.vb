' The holiday types of the account, each linking to its holidays (Holiday.aspx?HolidayTypeId=).
Public Class HolidaytypePage
    Inherits System.Web.UI.Page

    Protected WithEvents Grd As Global.System.Web.UI.WebControls.GridView

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Session("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If
        CType(Page.FindControl("tagStartTags"), StartTags).SetFilePrivileges()
        CType(Page.FindControl("tagHeader"), HeaderTag).strHeader = "Holiday Type"
        CType(Page.FindControl("tagFormC"), FormTagC).strHeader = "Holiday Types"
        If Not IsPostBack Then
            CType(Page.FindControl("tagNavigation"), NavigationTag).AddLink("HoliDay Type", "Holidaytype.aspx")
            With CType(Page.FindControl("tagMenu"), MenuTag)
                .strMenuId = "b4bd36ad-78d6-4efb-a97b-3130a279136e"
                .strMenuItem = "Timesheet Setup"
                .strMenuSub = "Holiday Type"
            End With
            Try
                Grd.DataSource = New TTS.HolidayTypes().GetHolidayTypeDataTable(True, "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", New String() {"tblHolidayType.HolidayTypeId", "tblHolidayType.Name"}, Nothing)
                Grd.DataBind()
            Catch ex As Exception
                Session("ses_objException") = ex
                Response.Redirect("ErrorPage.aspx")
            End Try
        End If
    End Sub
End Class
