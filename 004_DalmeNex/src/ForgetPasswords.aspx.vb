Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class ForgetPasswords
    Inherits System.Web.UI.Page

    Private strEmail As String
    Private strLoginId As String
    Private strPassword As String
    Dim objEncryption As New Encryption.RijndaelEnhancedEncryptionForPassword

    ''' <summary>
    ''' Both labels are hidden at the start of every request so a message from an earlier submission
    ''' does not stay on screen; SetEmployeeEmail shows labInvalidLogin again only when no employee
    ''' matches.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        labInvalidLogin.Visible = False
        labsuccess.Visible = False
    End Sub

    Private Sub btnback_Click(sender As Object, e As EventArgs) Handles btnback.Click
        Response.Redirect("login.aspx")
    End Sub

    Protected Sub btnLogin_Click(sender As Object, e As EventArgs) Handles btnLogin.Click
        ' The trimmed address is kept in strEmail, which SetEmployeeEmail reads as its lookup
        ' filter, so it must be set before that call.
        strEmail = Trim(txtEmailAddress.Text.ToString)
        SetEmployeeEmail()
    End Sub

    Private Sub SetEmployeeEmail()
        Dim objEmployee As New TTS.Employee
        Dim objEmployees As New TTS.Employees
        Dim arlEmployees As ArrayList
        Dim flagAuthenticated As Boolean = False
        Try
            ' The lookup filters on the entered address together with a fixed Guid argument; only
            ' the first matching employee is used, whatever the number of matches.
            arlEmployees = objEmployees.GetEmployees(True, , , , , , , , , strEmail, "ac0122d5-3eb2-4d37-adc4-ec6210805968")
            If arlEmployees.Count > 0 Then
                objEmployee = arlEmployees(0)
                SendEmailToEmployee(objEmployee)
                flagAuthenticated = True
            Else
                labInvalidLogin.Visible = True
            End If
        Catch ex As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            ' ErrorPage.aspx reads the stored exception from this session key.
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ' The dialog script is written only after a message was handed off; with no match the page
        ' shows the invalid label instead.
        If flagAuthenticated = True Then
            lblJavaScript.Text = "<script type='text/javascript'>showDialogue();</script>"
        End If
    End Sub

    Private Sub SendEmailToEmployee(objEmployee As TTS.Employee)
        Dim objOutgoingMessage As New TTS.OutgoingMessage
        With objOutgoingMessage
            'Set Email Template Id first
            .EmailTemplateId = New Guid("d8b38fc6-bc7e-45c6-b130-6f1ac43ff673")
            .RecipientId = objEmployee.EmployeeId
            .SendTime = Now()
            .RecipientTypeId = New Guid("fdfc3c2d-4923-4502-91c4-e0a70b78ffae")
            .AccountId = objEmployee.AccountId
            ' The employee's stored password is decrypted in place on this object.
            ' SecurityElement.Escape replaces XML special characters so the value cannot break the
            ' Parameter markup.
            objEmployee.Password = objEncryption.PerformDecryption(objEmployee.Password)
            .ParameterString = "<Parameter><EmailAddress>" + objEmployee.EmailAddress + "</EmailAddress><Password>" + System.Security.SecurityElement.Escape(objEmployee.Password) + "</Password></Parameter>"

            'Send object to eLib for processing and return the result
            Try
                TTS.eLib.Process(objOutgoingMessage, objEmployee.AccountId.ToString, True)
            Catch ex As Exception
                Session("ses_objException") = ex
                Response.Redirect("ErrorPage.aspx")
            End Try
        End With
    End Sub

End Class
