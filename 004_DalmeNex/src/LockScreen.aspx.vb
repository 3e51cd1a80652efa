Imports System.Web.UI

''' <summary>
''' Page shown while a signed-in session is locked. It re-checks the password of the user already
''' held in session and, on success, clears the lock and redirects either to a requested page or to
''' a default one.
''' </summary>
Public Class LockScreen
    Inherits System.Web.UI.Page

    Private objEmployee As New TTS.Employee
    Private objEmployees As New TTS.Employees
    Private objClientEmployee As New TTS.ClientEmployee
    Private objClientEmployees As New TTS.ClientEmployees
    ''' <summary>
    ''' Decrypts the stored password so it can be compared with the password typed on this page.
    ''' </summary>
    Private Encryption As New Encryption.RijndaelEnhancedEncryptionForPassword
    Private strLoginId As String
    Private strPassword As String
    ''' <summary>
    ''' Name shown on the page; Page_Load fills it from whichever session object matches the object
    ''' type.
    ''' </summary>
    Public strFullName As String = ""

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Without an object type there is no signed-in user to unlock, so the request is sent to
        ' the login page instead.
        If Session("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If

        ' The session is marked locked on every load, postbacks included; only a successful check
        ' in a verification method sets it back to False.
        Session("ses_Lock") = True

        ' Object type 1 means an employee is stored under ses_objEmployee and 2 means a client
        ' employee under ses_objClientEmployee; the picture is set up only for type 1.
        If Session("ses_object_type") = CByte(1) Then
            strFullName = Session("ses_objEmployee").FullName
            If Session("ses_objEmployee").ShowPic Then
                imgPic.Visible = True
            Else
                imgPic.Visible = False
            End If
            ' The picture URL carries both ids, for example EmployeeId=5 and AccountId=2 give
            ' EmployeePic.aspx?EmployeeId=5&AccountId=2.
            imgPic.ImageUrl = "EmployeePic.aspx?EmployeeId=" + Session("ses_objEmployee").EmployeeId.ToString + "&AccountId=" + Session("ses_objEmployee").AccountId.ToString
        ElseIf Session("ses_object_type") = CByte(2) Then
            strFullName = Session("ses_objClientEmployee").FullName
        End If

        ' Hidden on each load; the verification methods show it only when the lookup or the
        ' password comparison fails.
        labInvalidLogin.Visible = False
    End Sub

    Protected Sub btnLogin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLogin.Click
        If Session("ses_object_type") = CByte(1) Then
            objEmployee = Session("ses_objEmployee")
            ' The login id comes from the session object rather than the form, so only the locked
            ' user can unlock; only the password is typed, and it is trimmed.
            strLoginId = objEmployee.LoginId
            strPassword = Trim(txtPassword.Text.ToString)
            LoginEmployeeVerification()
        ElseIf Session("ses_object_type") = CByte(2) Then
            objClientEmployee = Session("ses_objClientEmployee")
            strLoginId = objClientEmployee.LoginId
            strPassword = Trim(txtPassword.Text.ToString)
            LoginClienttVerification()
        End If
    End Sub

    Private Sub LoginEmployeeVerification()

        ' Both values stay empty when no PageName is passed, which leads to the default
        ' destination after a successful check.
        Dim strQuery As String = "", ori_strPageName As String = ""
        If Not Request.QueryString("PageName") = Nothing Then
            strQuery = Request.QueryString("Query").ToString
            ori_strPageName = Request.QueryString("PageName").ToString
        End If

        Try
            objEmployee = objEmployees.LoginVerify(strLoginId, strPassword, False, False)
        Catch ex As Exception
            ' The exception is kept in session so the error page can read it after the redirect.
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        ' A failed lookup is detected by an EmployeeId equal to its type's default value.
        If Not objEmployee.EmployeeId = Nothing Then
            ' Ordinal comparison is case-sensitive and culture-independent, so "Secret" and
            ' "secret" do not match.
            If String.Equals(strPassword, Encryption.PerformDecryption(objEmployee.Password), StringComparison.Ordinal) Then
                ' Session state is refreshed and the lock cleared before any redirect, since the
                ' redirect ends the request.
                Session("ses_object_type") = CByte(1)
                Session("ses_objEmployee") = objEmployee
                Session("ses_Lock") = False

                ' Single quotes are stripped before checking; for example PageName=Reports with
                ' Query=id=3 redirects to Reports.aspx?id=3, while a failing or missing name goes
                ' to Dashboard.aspx.
                If Request.QueryString("PageName") = Nothing OrElse Not IsLocalPageName(ori_strPageName.Replace("'", "")) Then
                    Response.Redirect("Dashboard.aspx")
                Else
                    If strQuery = "" Then
                        ori_strPageName = ori_strPageName.Replace("'", "")
                        Response.Redirect(ori_strPageName + ".aspx")
                    Else
                        ori_strPageName = ori_strPageName.Replace("'", "")
                        Response.Redirect(ori_strPageName + ".aspx?" + strQuery)
                    End If
                End If
            Else
                labInvalidLogin.Visible = True
            End If
        Else
            labInvalidLogin.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Follows the same steps as LoginEmployeeVerification for client employees, but its lookup
    ''' takes one flag and its default destination is TimesheetApproval.aspx.
    ''' </summary>
    Private Sub LoginClienttVerification()

        Dim strQuery As String = "", ori_strPageName As String = ""
        If Not Request.QueryString("PageName") = Nothing Then
            strQuery = Request.QueryString("Query").ToString
            ori_strPageName = Request.QueryString("PageName").ToString
        End If

        Try
            objClientEmployee = objClientEmployees.LoginVerify(strLoginId, strPassword, False)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        If Not objClientEmployee.ClientEmployeeId = Nothing Then
            If String.Equals(strPassword, Encryption.PerformDecryption(objClientEmployee.Password), StringComparison.Ordinal) Then
                Session("ses_object_type") = CByte(2)
                Session("ses_objClientEmployee") = objClientEmployee
                Session("ses_Lock") = False

                If Request.QueryString("PageName") = Nothing OrElse Not IsLocalPageName(ori_strPageName.Replace("'", "")) Then
                    Response.Redirect("TimesheetApproval.aspx")
                Else
                    If strQuery = "" Then
                        ori_strPageName = ori_strPageName.Replace("'", "")
                        Response.Redirect(ori_strPageName + ".aspx")
                    Else
                        ori_strPageName = ori_strPageName.Replace("'", "")
                        Response.Redirect(ori_strPageName + ".aspx?" + strQuery)
                    End If
                End If
            Else
                labInvalidLogin.Visible = True
            End If
        Else
            labInvalidLogin.Visible = True
        End If
    End Sub

    Private Shared Function IsLocalPageName(ByVal pageName As String) As Boolean
        If String.IsNullOrEmpty(pageName) Then Return False
        For Each ch As Char In pageName
            If Char.IsControl(ch) OrElse ch = ":"c OrElse ch = "\"c Then Return False
        Next
        Return Not pageName.StartsWith("//")
    End Function

End Class
