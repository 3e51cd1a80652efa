' Serves the administration landing page. A visitor with no session object type is sent to the
' login page. Otherwise every request applies file privileges and the header, and only the first
' load adds the breadcrumb link and selects the admin menu.
Imports System.Data.SqlClient

Public Class Admin
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Session("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.End()
            Exit Sub
        Else
            LoadTag()
            If Not IsPostBack Then
                Dim nav As NavigationTag = CType(Page.FindControl("tagNavigation"), NavigationTag)
                nav.AddLink("Administration", "Admin.aspx")
                Dim tag As MenuTag = CType(Page.FindControl("tagMenu"), MenuTag)
                tag.strMenuId = "b4bd36ad-78d6-4efb-a97b-3130a279136e" 'Admin
                tag.strMenuItem = "All"
            End If
        End If

    End Sub
    ''' <summary>
    ''' Called on postbacks too, so privileges and header are reapplied on each request; if a tag
    ''' control is missing, FindControl returns Nothing and the member access that follows throws.
    ''' </summary>
    Private Sub LoadTag()
        Dim startTag As StartTags = CType(Page.FindControl("tagStartTags"), StartTags)
        startTag.SetFilePrivileges()

        Dim head As HeaderTag = CType(Page.FindControl("tagHeader"), HeaderTag)
        head.strHeader = "Administration"
    End Sub
End Class
