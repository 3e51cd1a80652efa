Imports TTS
Imports System.Web.UI
''' <summary>
''' Page whose response body is the stored picture bytes of one employee.
''' </summary>
Public Class EmployeePic
    Inherits System.Web.UI.Page

    Private objEmployeePic As New TTS.EmployeePic
    Private objEmployeePics As New EmployeePics
    Private strEmployeeId As String
    Private strAccountId As String

    ''' <summary>
    ''' With no session, it writes a script that opens the login page in the parent window instead
    ''' of redirecting.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Session.Item("ses_object_type") Is Nothing Then
            Response.Write("<SCRIPT LANGUAGE='javascript'>")
            Response.Write("window.open('../Login.aspx', '_parent')")
            Response.Write("</SCRIPT>")
            Response.End()
        End If
        Dim CtrlStartTags As UserControl = CType(Page.FindControl("StartTags"), UserControl)
        Dim StartTags As StartTags = CType(CtrlStartTags, StartTags)
        Call StartTags.SetFilePrivileges()

        ' With no EmployeeId the page writes nothing further.
        strEmployeeId = Request.QueryString("EmployeeId")

        If Not String.IsNullOrEmpty(strEmployeeId) Then
            objEmployeePic = objEmployeePics.GetById(strEmployeeId)
            ' The picture is sent only when its AccountId matches the session employee's account.
            If objEmployeePic.AccountId <> New Guid(Session("ses_objEmployee").AccountId.ToString) Then
                Response.Write("You are not authorized to view this page.")
                Response.End()
            End If
            ' A picture that is either DBNull or Nothing is skipped, so the response stays empty.
            If Not IsDBNull(objEmployeePic.Picture) AndAlso Not objEmployeePic.Picture Is Nothing Then
                Try

                    Response.BinaryWrite(objEmployeePic.Picture)
                    Response.Flush()
                    Response.End()
                Catch ex As Exception
                End Try
            End If
        End If


    End Sub
End Class
