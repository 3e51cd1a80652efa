' Lets a signed-in client employee view and edit their own profile: name fields, prefix, time zone
' and a status radio list. Page_Load checks the session, sets up the header tags and loads general
' preferences for the signed-in account. On first load it binds the lookup lists from TTS, then
' SetValue copies the session's client employee into the controls. The update click reads the
' controls back into that object, saves it through ClientEmployees.Save and stores the returned
' object in session. Lookup or save failures put the exception in session and redirect to
' ErrorPage.aspx.
Imports System.Data.SqlClient
Imports System.Web.UI
Imports System.Web.UI.WebControls
Public Class ClientEmployeeProfile : Inherits System.Web.UI.Page
    Dim GeneralPreferences As New TTS.GeneralPreferences
    Dim GeneralPreferencess As New TTS.GeneralPreferencess
    Dim objClientEmployee As New TTS.ClientEmployee
    Dim objClientEmployees As New TTS.ClientEmployees
    ''' <summary>
    ''' Passed unchanged as the third argument of TTS.Utilities.GetStatus in FillStatusRadioList,
    ''' and nothing in this class changes it.
    ''' </summary>
    Dim bSetStatusEnabeDisable As Boolean = True
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' A missing object type means no login, so Response.End stops the request before any code
        ' below runs against an empty session.
        If Session("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If
        LoadTag()
        ScriptManager.RegisterClientScriptBlock(Me.Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)
        ' This replaces the field's initial instance on every request, postbacks included, so
        ' GetValuse edits the object taken from session and imgupdate_Click puts the saved result
        ' back.
        objClientEmployee = CType(Session("ses_objClientEmployee"), TTS.ClientEmployee)
        ' The preferences are looked up by the AccountId of whichever object type is signed in;
        ' any other type keeps the default instance.
        If Session("ses_object_type") = TTS.Utilities.object_type_employee Then
            GeneralPreferences = CType(GeneralPreferencess.GetById(Session("ses_objEmployee").AccountId.ToString()), TTS.GeneralPreferences)
        ElseIf Session("ses_object_type") = TTS.Utilities.object_type_client_employee Then
            GeneralPreferences = CType(GeneralPreferencess.GetById(Session("ses_objClientEmployee").AccountId.ToString()), TTS.GeneralPreferences)
        End If
        ' Lists are bound and filled only on first load, so on postback the user's edits and
        ' selections survive until imgupdate_Click reads them; rebinding here would reset them
        ' first.
        If Not IsPostBack Then
            Dim clmyNavigation As NavigationTag = CType(Page.FindControl("tagNavigation"), NavigationTag)
            With clmyNavigation
                .AddLink("Client Employee Profile", "ClientEmployeeProfile.aspx")
            End With
            FillStatusRadioList()
            PrefixDropDown()
            FillStatusRadioList()
            TimesZoneDropDown()
            SetValue()

        End If
        ' The label is hidden on every load. imgupdate_Click runs after Page_Load and shows it
        ' again, so the message appears only on the response to an update.
        labupdate.Visible = False
    End Sub
    Private Sub LoadTag()
        Dim myStartTags As StartTags = CType(Page.FindControl("tagStartTags"), StartTags)
        myStartTags.SetFilePrivileges()
        Dim myHeader As HeaderTag = CType(Page.FindControl("tagHeader"), HeaderTag)
        myHeader.strHeader = "Client Profile"
        Dim myFormA As FormTagA = CType(Page.FindControl("tagFormA"), FormTagA)
        myFormA.strHeader = "Client Profile"
    End Sub
    Private Sub FillStatusRadioList()
        Dim objStatus As New TTS.Status
        Dim arrStatus As New ArrayList
        Try
            arrStatus = TTS.Utilities.GetStatus("", True, bSetStatusEnabeDisable, "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        radStatus.DataSource = arrStatus
        radStatus.DataValueField = "StatusId"
        radStatus.DataTextField = "Name"
        ' Defaults the choice to the first status; SetValuesStatus may change it once the
        ' employee's StatusId is known.
        radStatus.SelectedIndex = 0
        radStatus.DataBind()
    End Sub
    ''' <summary>
    ''' Linear search by item value. If no item matches, the current selection stays as it is.
    ''' </summary>
    Private Sub SetValuesStatus(ByVal strStatusId As String)
        Dim intIndex As Integer = 0
        For intIndex = 0 To radStatus.Items.Count - 1
            If strStatusId = radStatus.Items(intIndex).Value Then
                radStatus.SelectedIndex = intIndex
                Exit For
            End If
        Next
    End Sub
    Private Sub PrefixDropDown()
        Dim objPrefix As New TTS.Prefix
        Dim objPrefixs As New TTS.Prefixs
        Dim arrPrefix As New ArrayList
        Try
            arrPrefix = objPrefixs.GetPrefixs("", "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ddPrefix.DataSource = arrPrefix
        ddPrefix.DataValueField = "PrefixId"
        ddPrefix.DataTextField = "Name"
        ddPrefix.DataBind()
    End Sub
    Private Sub SetPrefixDropdown()
        ' An empty ClientEmployeeId means there is no stored employee, so the list keeps its
        ' default selection.
        If objClientEmployee.ClientEmployeeId <> System.Guid.Empty Then
            Dim intIndex As Integer = 0
            For intIndex = 0 To ddPrefix.Items.Count - 1
                ' Matching compares the Guid's string form with the item value text, so both must
                ' use the same Guid text format.
                If objClientEmployee.PrefixId.ToString() = ddPrefix.Items(intIndex).Value Then
                    ddPrefix.SelectedIndex = intIndex
                    ddPrefix.DataBind()
                    Exit For
                End If
            Next
        End If
    End Sub
    Private Sub TimesZoneDropDown()
        Dim objTimeZone As New TTS.TimeZone
        Dim objTimeZones As New TTS.TimeZones
        Dim arrTimeZone As New ArrayList
        Try
            arrTimeZone = objTimeZones.GetTimeZones("", "", 0, 0)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ddTimesZone.DataSource = arrTimeZone
        ddTimesZone.DataValueField = "TimeZoneId"
        ddTimesZone.DataTextField = "Name"
        ddTimesZone.DataBind()
    End Sub
    Private Sub SetTimesZoneDropdown()
        If objClientEmployee.ClientEmployeeId <> System.Guid.Empty Then
            Dim intIndex As Integer = 0
            For intIndex = 0 To ddTimesZone.Items.Count - 1
                If objClientEmployee.TimesZoneId.ToString() = ddTimesZone.Items(intIndex).Value Then
                    ddTimesZone.SelectedIndex = intIndex
                    ddTimesZone.DataBind()
                    Exit For
                End If
            Next
        End If
    End Sub
    Private Sub SetValue()
        txtFirstName.Text = objClientEmployee.FirstName.ToString()
        txtMiddleInitial.Text = objClientEmployee.MiddleInitial.ToString()
        txtLastName.Text = objClientEmployee.LastName.ToString()
        SetPrefixDropdown()
        SetTimesZoneDropdown()
        SetValuesStatus(objClientEmployee.StatusId.ToString())
        imgupdate.Visible = True
    End Sub
    Private Sub imgupdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles imgupdate.Click
        GetValuse()
        SaveValues()
        Session("ses_objClientEmployee") = objClientEmployee
        labupdate.Visible = True
    End Sub
    Private Sub GetValuse()
        ' The account is taken from the session object rather than the form, so the save stays
        ' tied to the signed-in account.
        objClientEmployee.AccountId = New Guid(Session("ses_objClientEmployee").AccountId.ToString())
        objClientEmployee.FirstName = txtFirstName.Text
        objClientEmployee.LastName = txtLastName.Text.ToString()
        objClientEmployee.MiddleInitial = txtMiddleInitial.Text.ToString()
        objClientEmployee.PrefixId = DropDownValue(ddPrefix)
        objClientEmployee.TimesZoneId = DropDownValue(ddTimesZone)
    End Sub
    ''' <summary>
    ''' With an empty list this returns the default Guid (Guid.Empty). A selected value that is not
    ''' Guid text makes New Guid throw.
    ''' </summary>
    Private Function DropDownValue(ByRef dd As DropDownList) As Guid
        Dim strDropDownValue As Guid
        If dd.Items.Count > 0 Then
            strDropDownValue = New System.Guid(dd.SelectedItem.Value)
        End If
        Return strDropDownValue
    End Function
    ''' <summary>
    ''' Save's return value replaces objClientEmployee. Only TTS.TSException is caught here; any
    ''' other exception propagates out of the click handler.
    ''' </summary>
    Private Sub SaveValues()
        Try
            objClientEmployee = objClientEmployees.Save(objClientEmployee, True, True)
        Catch ex As TTS.TSException
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub
    Private Sub btnback_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnback.Click
        ' Leaves without calling GetValuse or SaveValues, so unsaved edits on the form are
        ' dropped.
        Response.Redirect("TimesheetApproval.aspx")
    End Sub

End Class
