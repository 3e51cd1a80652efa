''' <summary>
''' Signs the current user out and sends them to Login.aspx. With no ses_object_type it redirects at
''' once; otherwise it expires that user type's login cookies and clears its session object, then
''' clears the type and selected-date session values. A type value other than the two handled skips
''' the cookie step.
''' </summary>
Public Class SignOut
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Session("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
        End If

        Select Case Session("ses_object_type")
            Case TTS.Enums.eObject_Type.Employee
                LogOutByEmployee()
            Case TTS.Enums.eObject_Type.ClientEmployee
                LogOutByClientEmployee()
        End Select


        Session("ses_object_type") = Nothing
        Session("ses_dtSelectedDate") = Nothing

        Response.Redirect("Login.aspx")

    End Sub
    Private Sub LogOutByEmployee()
        ' Setting the expiry one day in the past makes the browser drop the cookie.
        Response.Cookies("TS_EmployeeLoginId").Expires = DateTime.Now.AddDays(-1)
        Response.Cookies("TS_EmployeePassword").Expires = DateTime.Now.AddDays(-1)
        Session("ses_objEmployee") = Nothing
    End Sub

    Private Sub LogOutByClientEmployee()
        Response.Cookies("TS_ClientEmployeeLoginId").Expires = DateTime.Now.AddDays(-1)
        Response.Cookies("TS_ClientEmployeePassword").Expires = DateTime.Now.AddDays(-1)
        Session("ses_objClientEmployee") = Nothing
    End Sub
End Class
