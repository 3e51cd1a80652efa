Imports System.Web
Imports System.Web.SessionState

' Tests only, never part of the product: the test run serves it as TestSession.ashx from a copy of
' the site (SiteFixture). It puts an employee into the session exactly as Login does after its
' licence and password checks, so that tests begin behind the licence check.
Public Class TestSession
    Implements IHttpHandler, IRequiresSessionState

    Public ReadOnly Property IsReusable As Boolean Implements IHttpHandler.IsReusable
        Get
            Return False
        End Get
    End Property

    Public Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        If context.Request.QueryString("ClientEmployeeId") IsNot Nothing Then
            ' a client employee, as Login's client branch does
            Dim objClientEmployee As TTS.ClientEmployee = New TTS.ClientEmployees().GetById(context.Request.QueryString("ClientEmployeeId"))
            context.Session("ses_object_type") = 2
            context.Session("ses_objClientEmployee") = objClientEmployee
            context.Session("ses_Language_Culture") = objClientEmployee.Account.Language.Culture
            context.Response.Write(objClientEmployee.LoginId)
            Return
        End If
        Dim objEmployee As TTS.Employee = New TTS.Employees().GetById(context.Request.QueryString("EmployeeId"))
        context.Session("ses_object_type") = 1
        context.Session("ses_objEmployee") = objEmployee
        context.Session("ses_Language_Culture") = objEmployee.Account.Language.Culture
        context.Response.ContentType = "text/plain"
        context.Response.Write(objEmployee.LoginId)
    End Sub
End Class
