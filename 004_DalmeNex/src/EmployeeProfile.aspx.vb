' Lets a logged-in employee view and edit their own profile, which is held in session under
' "ses_objEmployee". On first load it binds the country list and copies the session employee into
' the form. On the update click it checks the employee number, copies the form back into the
' employee, saves it through Employees, then saves any picture or signature bytes and writes the
' saved employee back to session. The async upload handlers run in their own requests, so session
' keys are what carry the uploaded bytes to the later update click.
Imports TTS
Public Class EmployeeProfile
    Inherits System.Web.UI.Page
    Dim GeneralPreferences As New TTS.GeneralPreferences
    Dim GeneralPreferencess As New TTS.GeneralPreferencess

    Dim objEmployee As New Employee
    Dim objEmployees As New Employees
    Dim objEmployeePic As New TTS.EmployeePic
    Dim objEmployeePics As New EmployeePics


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' A missing object-type key means no login; Response.End stops the rest of Page_Load from
        ' running without a session employee.
        If Session("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If

        LoadTag()


        ScriptManager.RegisterClientScriptBlock(Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)

        ' objEmployee is reloaded from session on every request, postbacks included, because page
        ' fields do not survive between requests.
        objEmployee = Session("ses_objEmployee")
        GeneralPreferences = GeneralPreferencess.GetById(Session("ses_objEmployee").AccountId.ToString)
        ' Fields are filled only on first load so that a postback keeps what the user typed.
        If Not IsPostBack Then
            Dim objnav As DalmeNex.NavigationTag
            objnav = Page.FindControl("tagNavigation")
            With objnav
                .AddLink("Employee Profile", "EmployeeProfile.aspx")
            End With
            CountryDropDown()
            SetValue()
        End If
        labupdate.Visible = False
    End Sub
    Private Sub CountryDropDown()
        Dim objCountry As New TTS.Country
        Dim objCountrys As New TTS.Countrys
        Dim arr As New ArrayList
        arr = objCountrys.GetCountrys("", "")
        ddCountry.DataSource = arr
        ddCountry.DataValueField = "CountryId"
        ddCountry.DataTextField = "Name"

        ' The country is preselected only for an existing employee. If the match is the third
        ' country, intIndex is 2 and that index takes effect once DataBind creates the items.
        If objEmployee.EmployeeId <> Nothing Then
            Dim intIndex As Integer = 0
            For Each objCountry In arr
                If objCountry.CountryId = objEmployee.CountryId Then
                    ddCountry.SelectedIndex = intIndex
                End If
                intIndex = intIndex + 1
            Next

        End If
        ddCountry.DataBind()
    End Sub
    Private Sub LoadTag()
        Dim objHeader As DalmeNex.HeaderTag
        Dim objStartTags As DalmeNex.StartTags
        objStartTags = Page.FindControl("tagStartTags")
        objStartTags.SetFilePrivileges()
        objHeader = Page.FindControl("tagHeader")
        objHeader.strHeader = "Employee Profile"

        Dim objFormA As DalmeNex.FormTagA
        objFormA = Page.FindControl("tagFormA")
        objFormA.strHeader = "Employee Profile"
    End Sub
    Private Sub SetValue()
        txtAddressLine1.Text = objEmployee.Address1
        txtAddressLine2.Text = objEmployee.Address2
        txtCellPhone.Text = objEmployee.CellPhone
        txtCity.Text = objEmployee.City
        txtFirstName.Text = objEmployee.FirstName
        txtHomePhone.Text = objEmployee.HomePhone
        ' An ID equal to its default value shows as an empty box rather than that default.
        txtEmployeeId.Text = IIf(objEmployee.ID = Nothing, "", objEmployee.ID)
        txtLastName.Text = objEmployee.LastName
        txtMI.Text = objEmployee.MiddleInitial
        chkShowPciture.Checked = objEmployee.ShowPic
        txtState.Text = objEmployee.State
        txtWorkPhone.Text = objEmployee.WorkPhoneNo
        txtZip.Text = objEmployee.Zip
        If objEmployee.ShowPic = True Then
            imgPic.Visible = True

        Else
            imgPic.Visible = False


        End If
        ' The URL is set even when the image is hidden, so ticking the checkbox and saving needs
        ' no other change to show it.
        imgPic.ImageUrl = "EmployeePic.aspx?EmployeeId=" + objEmployee.EmployeeId.ToString()


        imgupdate.Visible = True

    End Sub


    Private Sub imgupdate_Click(sender As Object, e As System.EventArgs) Handles imgupdate.Click
        ' A non-numeric employee number aborts the update without any message.
        If Not IsNumeric(txtEmployeeId.Text) Then Exit Sub
        ' The duplicate check only matters when the number has changed. For example, changing ID
        ' 12 to 15 when 15 already exists in the account shows LabEmployeeId and saves nothing.
        If objEmployee.ID <> CInt(txtEmployeeId.Text) And objEmployees.EmployeeNumberCheck(txtEmployeeId.Text.ToString, Session("ses_objEmployee").AccountId.ToString) Then
            LabEmployeeId.Visible = True
            Exit Sub
        End If
        ' Order matters: SaveValues replaces objEmployee with the object Save returns, and
        ' UploadFiles then takes its EmployeeId from that object.
        GetValuse()
        SaveValues()
        UploadFiles()
        Session("ses_objEmployee") = objEmployee
        labupdate.Visible = True
    End Sub
    Private Sub GetValuse()
        ' The account always comes from the session employee, never from the form.
        objEmployee.AccountId = New Guid(Session("ses_objEmployee").AccountId.ToString)
        objEmployee.Address1 = txtAddressLine1.Text.ToString
        objEmployee.Address2 = txtAddressLine2.Text.ToString
        objEmployee.CellPhone = txtCellPhone.Text.ToString
        objEmployee.City = txtCity.Text.ToString
        objEmployee.CountryId = DropDownValue(ddCountry)
        objEmployee.FirstName = txtFirstName.Text
        objEmployee.HomePhone = txtHomePhone.Text.ToString
        objEmployee.ID = txtEmployeeId.Text.ToString
        objEmployee.LastName = txtLastName.Text.ToString
        objEmployee.MiddleInitial = txtMI.Text.ToString
        objEmployee.ShowPic = chkShowPciture.Checked
        objEmployee.State = txtState.Text.ToString
        objEmployee.WorkPhoneNo = txtWorkPhone.Text.ToString
        objEmployee.Zip = txtZip.Text.ToString
    End Sub
    ''' <summary>
    ''' Returns Guid.Empty when the list has no items, because gu keeps its default value.
    ''' </summary>
    Private Function DropDownValue(ByRef dd As DropDownList) As Guid
        Dim gu As Guid
        If dd.Items.Count > 0 Then
            gu = New Guid(dd.SelectedItem.Value)
        End If
        Return gu
    End Function
    Private Sub SaveValues()
        ' Only TSException is caught here; other exceptions from Save propagate.
        Try
            objEmployee = objEmployees.Save(objEmployee)
        Catch exp As TSException

            Session("ses_objException") = exp
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub
    Private Sub UploadFiles()
        Try
            If Session("ses_imgSignature") IsNot Nothing Then
                objEmployeePic.Signature = Session("ses_imgSignature")
            End If
            If Session("ses_imgPicture") IsNot Nothing Then
                objEmployeePic.Picture = Session("ses_imgPicture")
            End If
            ' Either upload alone triggers a save; a part that was not uploaded keeps
            ' objEmployeePic's default value.
            If Session("ses_imgPicture") IsNot Nothing Or Session("ses_imgSignature") IsNot Nothing Then

                objEmployeePic.AccountId = objEmployee.AccountId
                objEmployeePic.EmployeeId = objEmployee.EmployeeId
                SaveValuesEmployeePic()
                ' The keys are cleared after saving so a later update does not save the same bytes
                ' again.
                Session("ses_imgPicture") = Nothing
                Session("ses_imgSignature") = Nothing
            End If
        Catch exp As Exception
            Session("ses_objException") = exp
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub
    Private Sub SaveValuesEmployeePic()
        Try
            objEmployeePics.Save(objEmployeePic, False)
        Catch exp As TSException

            Session("ses_objException") = exp
            Response.Redirect("ErrorPage.aspx")
        End Try

    End Sub

    Private Sub btnback_Click(sender As Object, e As EventArgs) Handles btnback.Click
        Response.Redirect("Dashboard.aspx")
    End Sub

    Private Sub afuPicture_UploadedComplete(sender As Object, e As AjaxControlToolkit.AsyncFileUploadEventArgs) Handles afuPicture.UploadedComplete
        If afuPicture.HasFile Then
            Dim stream As IO.Stream = afuPicture.PostedFile.InputStream
            ' The upper bound is Length - 1, so the array holds exactly Length bytes, filled by a
            ' single Read call.
            Dim contents(stream.Length - 1) As Byte
            stream.Read(contents, 0, stream.Length)

            ' The bytes wait in session until imgupdate_Click saves them.
            Session("ses_imgPicture") = contents
        End If
    End Sub

    Private Sub afuSignature_UploadedComplete(sender As Object, e As AjaxControlToolkit.AsyncFileUploadEventArgs) Handles afuSignature.UploadedComplete
        If afuSignature.HasFile Then
            Dim stream As IO.Stream = afuSignature.PostedFile.InputStream
            Dim contents(stream.Length - 1) As Byte
            stream.Read(contents, 0, stream.Length)

            ' Kept apart from the picture key so the two uploads can be saved independently.
            Session("ses_imgSignature") = contents
        End If
    End Sub
End Class
