' The page lets a signed-in user filter the organization's projects by client, project type,
' project status and enabled state, then shows the matching rows in a local report. On first load
' it fills three drop-downs and a radio list, and each of these has a zero-GUID entry that means
' no filter. The search button runs SetValue, which copies the selections into the string fields,
' and then DataGrid, which calls GetSQL to turn those fields into the query. A new page instance
' handles each request, so the fields start empty and SetValue must run before GetSQL on the same
' postback.
Imports Microsoft.Reporting.WebForms

Public Class AllProjectsofOrganization
    Inherits System.Web.UI.Page
    
    Private ds As DataSet
    Dim strProjectId As String = ""
    ''' <summary>
    ''' SetValue fills these fields and GetSQL reads them; a zero GUID in any of them leaves that
    ''' column out of the WHERE clause.
    ''' </summary>
    Dim strClientId As String = ""
    Dim strProjectTypeId As String = ""
    Dim strProjectStatusId As String = ""
    Dim strStatusId As String = ""
    
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        'Put user code to initialize the page here
        If Session("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If
        ' LoadTag runs on postbacks as well, so the privilege check and header text are applied on
        ' every request.
        LoadTag()
        ScriptManager.RegisterClientScriptBlock(Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)
        
        ' The lists are filled only on the first GET; postbacks depend on the controls' view state
        ' to keep the items and the user's selections until the search click.
        If Not IsPostBack() Then
            Dim uc As UserControl = Page.FindControl("tagNavigation")
            Dim tagNavigation As NavigationTag = CType(uc, NavigationTag)
            With tagNavigation
                .AddLink("All Projects of Organization", "AllProjectsofOrganization.aspx")
            End With
            
            Dim uctagMenu As UserControl = Page.FindControl("tagMenu")
            Dim tagMenu As MenuTag = CType(uctagMenu, MenuTag)
            With tagMenu
                .strMenuId = "0b24c10a-5beb-4e67-b2af-53fbadfcbb0c"
                .strMenuItem = "Administrator"
                .strMenuSub = "All Projects of Organization"
            End With
            
            ClientDropDown()
            ProjectTypeDropDown()
            ProjectStatusDropDown()
            FillStatusStatusRadioList()
        End If
    End Sub
    
    Private Sub LoadTag()
        Dim ucFormTag As UserControl = Page.FindControl("tagStartTags")
        Dim tgStart As StartTags = CType(ucFormTag, StartTags)
        tgStart.SetFilePrivileges()
        
        Dim utagHeader As UserControl = Page.FindControl("tagHeader")
        Dim tagHeader As HeaderTag = CType(utagHeader, HeaderTag)
        tagHeader.strHeader = "All Projects of Organization"
        
        Dim utagFormA As UserControl = Page.FindControl("tagFormA")
        Dim tagFormA As FormTagA = CType(utagFormA, FormTagA)
        tagFormA.strHeader = "All Projects of Organization"
        
        Dim utagFormC As UserControl = Page.FindControl("tagFormC")
        Dim tagFormC As FormTagC = CType(utagFormC, FormTagC)
        tagFormC.strHeader = "All Projects of Organization"
    End Sub
    
    Private Sub ClientDropDown()
        Dim objClient As New TTS.Client
        Dim objClients As New TTS.Clients
        Dim arrClient As New ArrayList
        
        ' Only the first flag and the session employee's account id carry real values; every other
        ' argument is an empty string, zero or 1/1/1900.
        arrClient = objClients.GetClients(True, "", 0, "", "", "", "", "", "", "", "", "", "", "", "", 0.0, "", "", _
                                         "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", _
                                         Session("ses_objEmployee").AccountId.ToString(), "", "", "", "")
        
        ' The zero-GUID "<All>" entry is inserted at index 0 so it is the default choice, and
        ' GetSQL adds no ClientId condition for it.
        objClient.ClientId = New Guid("00000000-0000-0000-0000-000000000000")
        objClient.ClientName = "<All>"
        arrClient.Insert(0, objClient)
        
        ddClients.DataSource = arrClient
        ddClients.DataValueField = "ClientId"
        ddClients.DataTextField = "ClientName"
        ddClients.DataBind()
    End Sub
    
    Private Sub ProjectTypeDropDown()
        Dim objProjectType As New TTS.ProjectType
        Dim objProjectTypes As New TTS.ProjectTypes
        Dim arrProjectType As New ArrayList
        
        arrProjectType = objProjectTypes.GetProjectTypes(True, "", 0, "", "", #1/1/1900#, #1/1/1900#, "", _
                                         #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), "", "")
        
        objProjectType.ProjectTypeId = New Guid("00000000-0000-0000-0000-000000000000")
        objProjectType.Name = "<All>"
        arrProjectType.Insert(0, objProjectType)
        
        ddProjectType.DataSource = arrProjectType
        ddProjectType.DataValueField = "ProjectTypeId"
        ddProjectType.DataTextField = "Name"
        ddProjectType.DataBind()
    End Sub
    
    Private Sub ProjectStatusDropDown()
        Dim objStatus As New TTS.Status
        Dim objStatuss As New TTS.Statuss
        Dim arrStatuss As New ArrayList
        
        ' The statuses are requested with a fixed GUID argument, and an "<All>" zero-GUID entry is
        ' placed ahead of them in the same way as for clients.
        arrStatuss = objStatuss.GetStatuss(True, "", "", "ad704304-b4be-4d04-a351-2bf0da6c57c7", "", "")
        objStatus.StatusId = New Guid("00000000-0000-0000-0000-000000000000")
        objStatus.Name = "<All>"
        arrStatuss.Insert(0, objStatus)
        
        ddProjectStatus.DataSource = arrStatuss
        ddProjectStatus.DataValueField = "StatusId"
        ddProjectStatus.DataTextField = "Name"
        ddProjectStatus.DataBind()
    End Sub
    
    Private Sub FillStatusStatusRadioList()
        Dim objStatusBoth As New TTS.Status
        Dim objStatusActive As New TTS.Status
        Dim objStatusHold As New TTS.Status
        
        Dim arrStatus As New ArrayList
        ' "Both" carries the zero GUID, so it adds no StatusId equality filter, while "Enable" and
        ' "Disabled" send their own GUIDs into the StatusId = clause.
        objStatusBoth.StatusId = New Guid("00000000-0000-0000-0000-000000000000")
        objStatusBoth.Name = "Both"
        arrStatus.Add(objStatusBoth)
        
        objStatusActive.StatusId = New Guid("ac0122d5-3eb2-4d37-adc4-ec6210805968")
        objStatusActive.Name = "Enable"
        arrStatus.Add(objStatusActive)
        
        objStatusHold.StatusId = New Guid("c641060a-18cc-4b9d-8ff5-c4a602d22477")
        objStatusHold.Name = "Disabled"
        arrStatus.Add(objStatusHold)
        
        radStatus.DataSource = arrStatus
        radStatus.DataValueField = "StatusId"
        radStatus.DataTextField = "Name"
        radStatus.SelectedIndex = 0
        radStatus.DataBind()
    End Sub
    
    Private Sub SetValue()
        ' If a list has no items, SelectedItem would be Nothing, so the zero GUID is used instead;
        ' SafeGuid also maps any text that does not parse to the zero GUID.
        strProjectTypeId = SafeGuid(If(ddProjectType.Items.Count > 0, ddProjectType.SelectedItem.Value, "00000000-0000-0000-0000-000000000000"))
        strProjectStatusId = SafeGuid(If(ddProjectStatus.Items.Count > 0, ddProjectStatus.SelectedItem.Value, "00000000-0000-0000-0000-000000000000"))
        strClientId = SafeGuid(If(ddClients.Items.Count > 0, ddClients.SelectedItem.Value, "00000000-0000-0000-0000-000000000000"))
        strStatusId = SafeGuid(If(radStatus.Items.Count > 0, radStatus.SelectedItem.Value, "00000000-0000-0000-0000-000000000000"))
    End Sub
    
    ''' <summary>
    ''' Parsing and re-printing gives the lowercase, hyphenated form, so
    ''' "{AC0122D5-3EB2-4D37-ADC4-EC6210805968}" becomes "ac0122d5-3eb2-4d37-adc4-ec6210805968";
    ''' unparseable input returns the zero GUID.
    ''' </summary>
    Private Function SafeGuid(ByVal value As String) As String
        Dim parsed As Guid
        If Guid.TryParse(value, parsed) Then
            Return parsed.ToString()
        End If
        Return "00000000-0000-0000-0000-000000000000"
    End Function
    
    Private Sub DataGrid()
        Dim objReport As New Report
        Try
            rv.ProcessingMode = ProcessingMode.Local
            rv.LocalReport.ReportPath = Server.MapPath("~/AllProjectsofOrganization.rdlc")
            
            ' The table name passed to GetData must be the same name used to read the table back
            ' on the next line.
            Dim dsReport As dsReport = objReport.GetData(GetSQL(), "tblAllProjectsofOrganization")
            ' The data source is named "dsReport", which is the name the .rdlc report has to use
            ' for its dataset.
            Dim rdsReport As New ReportDataSource("dsReport", dsReport.Tables("tblAllProjectsofOrganization"))
            
            ' Clearing first means a repeated search replaces the earlier results instead of
            ' adding a second data source.
            rv.LocalReport.DataSources.Clear()
            rv.LocalReport.DataSources.Add(rdsReport)
        Catch ex As Exception
            ' Any failure in building the query, loading the data or setting up the report stores
            ' the exception under ses_objException and then redirects to the error page.
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub
    
    Private Function GetSQL() As String
        Dim _sql As String = "SELECT * FROM   tblAllProjectsofOrganization"
        Dim _search As String = ""
        
        ' Each optional clause is prefixed with " and " only when something is already in _search,
        ' so the first clause has no leading conjunction.
        If Not strProjectStatusId = "00000000-0000-0000-0000-000000000000" Then
            _search += CType(IIf(_search = "", "", " and "), String)
            _search += " ProjectStatusId = '" & strProjectStatusId & "'"
        End If
        
        If Not strProjectTypeId = "00000000-0000-0000-0000-000000000000" Then
            _search += CType(IIf(_search = "", "", " and "), String)
            _search += " ProjectTypeId = '" & strProjectTypeId & "'"
        End If
        
        If Not strClientId = "00000000-0000-0000-0000-000000000000" Then
            _search += CType(IIf(_search = "", "", " and "), String)
            _search += " ClientId = '" & strClientId & "'"
        End If
        
        If Not strStatusId = "00000000-0000-0000-0000-000000000000" Then
            _search += CType(IIf(_search = "", "", " and "), String)
            _search += " StatusId = '" & strStatusId & "'"
        End If
        
        ' The AccountId clause is always added, so _search is never empty and " where" is always
        ' appended. For example, with only a client chosen the result is "SELECT * FROM
        ' tblAllProjectsofOrganization where ClientId = '…' and AccountId = '…' and StatusId <>
        ' '…'".
        _search += CType(IIf(_search = "", "", " and "), String)
        _search += " AccountId = '" & Session("ses_objEmployee").AccountId.ToString() & "'"
        
        _search += CType(IIf(_search = "", "", " and "), String)
        ' Rows with this status id are always excluded, whatever the radio list selection.
        _search += " StatusId <>  '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        
        ' Every clause begins with a space, so " where" followed by " ClientId…" gives "where
        ' ClientId…".
        _sql += CType(IIf(_search = "", "", " where"), String) & _search
        Return _sql
    End Function
    
    Private Sub btnsearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnsearch.Click
        ' SetValue must run first, because DataGrid's query reads the fields that SetValue fills.
        SetValue()
        DataGrid()
    End Sub
    
    Private Sub btnback_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnback.Click
        Response.Redirect("Dashboard.aspx")
    End Sub
    
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Redirecting to the same page makes a fresh GET, so IsPostBack is false and every filter
        ' goes back to "<All>" or "Both".
        Response.Redirect("AllProjectsofOrganization.aspx")
    End Sub
    
End Class
