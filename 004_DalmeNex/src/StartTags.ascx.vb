''' <summary>
''' Guards each page that hosts it. Page_Load sends a visitor with no ses_object_type to Login.aspx,
''' sends a locked session to LockScreen.aspx, and redirects a user who may not open the current
''' page to InfoPage.aspx. The session key ses_object_type selects the employee path or the
''' client-employee path, and the matching session object supplies the ids for the page check.
''' SetFilePrivileges does not run from Page_Load. It reads the same session values, gets the
''' role-to-page permission rows for the current script name, and stores a TTS.ASPXPermission under
''' ses_AspxFilePermission, with each returned action set to False.
''' </summary>
Public Class StartTags
    Inherits System.Web.UI.UserControl

    ''' <summary>
    ''' These start as new empty instances; Page_Load replaces only the one that matches the session
    ''' type with the object held in session.
    ''' </summary>
    Dim objEmployee As TTS.Employee = New TTS.Employee
    Dim objClientEmployee As TTS.ClientEmployee = New TTS.ClientEmployee
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The written script opens Login.aspx in the parent frame, so a framed page sends the
        ' whole window to Login.aspx. Response.End then stops the request before the lock and
        ' access checks.
        If Session("ses_object_type") Is Nothing Then
            Response.Write("<SCRIPT LANGUAGE='javascript'>")
            Response.Write("window.open('Login.aspx', '_parent')")
            Response.Write("</SCRIPT>")
            Response.End()
        End If
        If Not Session("ses_Lock") Is Nothing Then
            ' Under Option Strict Off the session value is converted to Boolean, so a stored True
            ' sends every hosting page to LockScreen.aspx.
            If Session("ses_Lock") Then Response.Redirect("LockScreen.aspx")
        End If
        Select Case Session("ses_object_type")
            Case TTS.Enums.eObject_Type.Employee
                ' CType needs ses_objEmployee to hold a TTS.Employee; the file check below reads
                ' its EmployeeId.
                objEmployee = CType(Session("ses_objEmployee"), TTS.Employee)
                CheckEmployeeFileAccess()
            Case TTS.Enums.eObject_Type.ClientEmployee
                objClientEmployee = CType(Session("ses_objClientEmployee"), TTS.ClientEmployee)
                CheckClientEmployeeFileAccess()
        End Select
    End Sub

    Private Sub CheckEmployeeFileAccess()
        Dim bFileAccess As Boolean
        Dim strScriptName As String = Request.ServerVariables("Script_Name")
        Dim words() As String = strScriptName.Split("/")
        strScriptName = words.GetValue(words.GetUpperBound(0))
        ' The employee id goes in the second argument and the client id is left empty. The last
        ' argument is whether the employee holds the role with this id.
        bFileAccess = TTS.Utilities.IsFileAccess(strScriptName, objEmployee.EmployeeId.ToString(), "", objEmployee.IsEmployeeHaveRole("afd634e4-7d2e-4ed2-b74b-e15bb2f4e845", ""))
        ' The name test ignores case through ToUpper. InfoPage.aspx and ErrorPage.aspx are exempt,
        ' so a denied user who lands on InfoPage.aspx is not sent back to it in a loop. And does
        ' not short-circuit, so all three tests are evaluated.
        If Not bFileAccess And strScriptName.ToUpper <> "INFOPAGE.ASPX" And strScriptName.ToUpper <> "ERRORPAGE.ASPX" Then Response.Redirect("InfoPage.aspx")
    End Sub
    Private Sub CheckClientEmployeeFileAccess()
        Dim bFileAccess As Boolean
        Dim strScriptName As String = Request.ServerVariables("Script_Name")
        Dim words() As String = strScriptName.Split("/")
        strScriptName = words.GetValue(words.GetUpperBound(0))
        ' Client employees pass an empty employee id, their own id in the third argument, and
        ' False for the role flag.
        bFileAccess = TTS.Utilities.IsFileAccess(strScriptName, "", objClientEmployee.ClientEmployeeId.ToString(), False)
        If Not bFileAccess And strScriptName.ToUpper <> "INFOPAGE.ASPX" And strScriptName.ToUpper <> "ERRORPAGE.ASPX" Then Response.Redirect("InfoPage.aspx")
    End Sub

    Public Sub SetFilePrivileges()
        ' Any other ses_object_type value, including Nothing, matches no case, so nothing runs and
        ' ses_AspxFilePermission keeps its previous value.
        Select Case Session("ses_object_type")
            Case TTS.Enums.eObject_Type.Employee
                SetEmployeeFilePrivileges()
            Case TTS.Enums.eObject_Type.ClientEmployee
                SetClientEmployeeFilePermissions()
        End Select
    End Sub

    Private Sub SetEmployeeFilePrivileges()
        ' This reads the employee from session rather than from the field, so it does not depend
        ' on which path Page_Load took.
        Dim objEmployee As TTS.Employee = CType(Session("ses_objEmployee"), TTS.Employee)
        Dim arFileAccessbyEmployee, arRoleFilePermissions, arFile As ArrayList
        Dim strSql, strScriptName As String
        Dim i As Integer
        Dim objRoleFilePermission As TTS.RoleFilePermission
        Dim objAspxPermission As TTS.ASPXPermission

        strScriptName = Request.ServerVariables("Script_Name")
        Dim words() As String = strScriptName.Split("/")
        strScriptName = words.GetValue(words.GetUpperBound(0))
        objAspxPermission = New TTS.ASPXPermission
        Session("ses_objAspxFilePrivileges") = Nothing
        arFileAccessbyEmployee = New ArrayList
        Dim objEmployeeRoles As New TTS.EmployeeRoles
        ' Only the number of returned roles is used below; it selects the HAVING threshold of the
        ' query.
        arFileAccessbyEmployee = objEmployeeRoles.GetEmployeeRoles("", objEmployee.EmployeeId.ToString(), "", objEmployee.AccountId.ToString(), "", "", "")
        Dim objFile As New TTS.File
        Dim objFiles As New TTS.Files
        arFile = New ArrayList
        arFile = objFiles.GetFiles(0, "FileId", strScriptName, "", "")
        If arFile.Count > 0 Then
            objFile = CType(arFile(0), TTS.File)
        End If


        arRoleFilePermissions = New ArrayList
        ' With more than one role, HAVING count > 1 keeps a permission only when at least two
        ' role-file rows for this page carry it; with one role or none, count > 0 keeps every
        ' linked permission. Example: with roles A and B, if Delete is linked to the page under A
        ' only, its count is 1 and Delete stays on. If it is linked under both roles, its count is
        ' 2 and Delete is turned off.
        If arFileAccessbyEmployee.Count > 1 Then
            ' Single quotes in the page name are doubled before it is placed in the SQL literal.
            ' The ids are inserted as their Guid strings, and rows are limited to the employee's
            ' own AccountId.
            strSql = "Select Max(RoleFilePermissionId) As RoleFilePermissionId, Max(PermissionId) As PermissionId, Max(RoleFileId) As RoleFileId from tblRoleFilePermission where RoleFileId IN (Select RoleFileId from tblRoleFile where RoleId IN (Select RoleId from tblEmployeeRole where EmployeeId='" & objEmployee.EmployeeId.ToString() & "' and AccountId = '" & objEmployee.AccountId.ToString() & "') AND FileId IN (Select FileId from tblFile where FileName = '" & strScriptName.Replace("'", "''") & "')) group by PermissionId having count(PermissionId) > 1"
        Else
            strSql = "Select Max(RoleFilePermissionId) As RoleFilePermissionId, Max(PermissionId) As PermissionId, Max(RoleFileId) As RoleFileId from tblRoleFilePermission where RoleFileId IN (Select RoleFileId from tblRoleFile where RoleId IN (Select RoleId from tblEmployeeRole where EmployeeId='" & objEmployee.EmployeeId.ToString() & "' and AccountId = '" & objEmployee.AccountId.ToString() & "') AND FileId IN (Select FileId from tblFile where FileName = '" & strScriptName.Replace("'", "''") & "')) group by PermissionId having count(PermissionId) > 0"
        End If

        ' Holders of the role with this id skip the query, so arRoleFilePermissions stays empty
        ' and no flag is turned off; every flag keeps the value a new TTS.ASPXPermission starts
        ' with.
        If Not objEmployee.IsEmployeeHaveRole("afd634e4-7d2e-4ed2-b74b-e15bb2f4e845", "") Then
            arRoleFilePermissions = TTS.BaseTable.Search(strSql, New TTS.RoleFilePermission)
        End If

        If arRoleFilePermissions.Count > 0 Then
            For i = 0 To arRoleFilePermissions.Count - 1
                objRoleFilePermission = New TTS.RoleFilePermission
                objRoleFilePermission = CType(arRoleFilePermissions(i), TTS.RoleFilePermission)
                ' Guid.ToString gives lowercase hyphenated text, the same form as these literals.
                ' An id that is not listed leaves the flags unchanged, and a repeated id only sets
                ' the same flag to False again.
                Select Case objRoleFilePermission.PermissionId.ToString()
                    Case "3ed72b11-e095-480f-9b1b-e998a20fde00" 'Add/Save
                        objAspxPermission.bAddSaveItem = False
                    Case "c5d85169-1204-416d-a73a-b84d47a47d56" 'Edit/Update
                        objAspxPermission.bEditUpdateItem = False
                    Case "3a79aae7-a2a2-47fc-9280-0e78de992ce5" 'Delete
                        objAspxPermission.bDeleteItem = False
                    Case "a75941db-11f5-49a2-93e6-4916781d5396" 'Search Item
                        objAspxPermission.bSearchItem = False
                    Case "e972a50e-cf05-4bf3-b0ce-76ba104715a9" 'Show Item
                        objAspxPermission.bShowItem = False
                    Case "6df1050d-7090-4a39-826c-df7c25ca3598" 'Verify Authentication
                        objAspxPermission.bVerifyAuthentication = False
                    Case "fb934714-89ac-4a07-a445-cb91dfc80786" 'Drilldown Link
                        objAspxPermission.bDrilldownLinks = False
                End Select
            Next
        End If
        ' Stored on every call, even when nothing was turned off, so the key always holds the
        ' result for the page that called last.
        Session("ses_AspxFilePermission") = objAspxPermission
    End Sub
    ''' <summary>
    ''' Same steps as the employee version, except that roles come from tblClientEmployeeRole by
    ''' client employee id alone, with no account filter and no role exemption, so the query always
    ''' runs.
    ''' </summary>
    Private Sub SetClientEmployeeFilePermissions()
        Dim objClientEmployee As TTS.ClientEmployee = CType(Session("ses_objClientEmployee"), TTS.ClientEmployee)

        Dim arFileAccessbyClientEmployee, arRoleFilePermissions, arFile As ArrayList
        Dim strSql, strScriptName As String
        Dim i As Integer
        Dim objRoleFilePermission As TTS.RoleFilePermission
        Dim objAspxPermission As TTS.ASPXPermission

        strScriptName = Request.ServerVariables("Script_Name")
        Dim words() As String = strScriptName.Split("/")
        strScriptName = words.GetValue(words.GetUpperBound(0))
        objAspxPermission = New TTS.ASPXPermission
        Session("ses_objAspxFilePermissions") = Nothing
        arFileAccessbyClientEmployee = New ArrayList

        Dim objClientEmployeeRoles As New TTS.ClientEmployeeRoles
        ' Only the count of these roles matters; it selects the HAVING threshold below, as in the
        ' employee version.
        arFileAccessbyClientEmployee = objClientEmployeeRoles.GetClientEmployeeRoles("", objClientEmployee.ClientEmployeeId.ToString(), "", "", "", "", "")
        Dim objFile As New TTS.File
        Dim objFiles As New TTS.Files
        arFile = New ArrayList
        arFile = objFiles.GetFiles(0, "FileId", strScriptName, "", "")
        If arFile.Count > 0 Then
            objFile = CType(arFile(0), TTS.File)
        End If

        arRoleFilePermissions = New ArrayList

        If arFileAccessbyClientEmployee.Count > 1 Then
            ' Same rule as the employee version: with several roles, a permission is turned off
            ' only when at least two role-file rows for this page carry it.
            strSql = "Select Max(RoleFilePermissionId) As RoleFilePermissionId, Max(PermissionId) As PermissionId, Max(RoleFileId) As RoleFileId from tblRoleFilePermission where RoleFileId IN (Select RoleFileId from tblRoleFile where RoleId IN (Select RoleId from tblClientEmployeeRole where ClientEmployeeId='" & objClientEmployee.ClientEmployeeId.ToString() & "') AND FileId IN (Select FileId from tblFile where FileName = '" & strScriptName.Replace("'", "''") & "')) group by PermissionId having count(PermissionId) > 1"
        Else
            strSql = "Select Max(RoleFilePermissionId) As RoleFilePermissionId, Max(PermissionId) As PermissionId, Max(RoleFileId) As RoleFileId from tblRoleFilePermission where RoleFileId IN (Select RoleFileId from tblRoleFile where RoleId IN (Select RoleId from tblClientEmployeeRole where ClientEmployeeId= '" & objClientEmployee.ClientEmployeeId.ToString() & "') AND FileId IN (Select FileId from tblFile where FileName = '" & strScriptName.Replace("'", "''") & "')) group by PermissionId having count(PermissionId) > 0"
        End If
        ' Each returned row is read as a TTS.RoleFilePermission, with the column aliases matching
        ' its fields.
        arRoleFilePermissions = TTS.BaseTable.Search(strSql, New TTS.RoleFilePermission)

        If arRoleFilePermissions.Count > 0 Then
            For i = 0 To arRoleFilePermissions.Count - 1
                objRoleFilePermission = New TTS.RoleFilePermission
                objRoleFilePermission = CType(arRoleFilePermissions(i), TTS.RoleFilePermission)
                Select Case objRoleFilePermission.PermissionId.ToString()
                    Case "3ed72b11-e095-480f-9b1b-e998a20fde00" 'Add/Save
                        objAspxPermission.bAddSaveItem = False
                    Case "c5d85169-1204-416d-a73a-b84d47a47d56" 'Edit/Update
                        objAspxPermission.bEditUpdateItem = False
                    Case "3a79aae7-a2a2-47fc-9280-0e78de992ce5" 'Delete
                        objAspxPermission.bDeleteItem = False
                    Case "a75941db-11f5-49a2-93e6-4916781d5396" 'Search Item
                        objAspxPermission.bSearchItem = False
                    Case "e972a50e-cf05-4bf3-b0ce-76ba104715a9" 'Show Item
                        objAspxPermission.bShowItem = False
                    Case "6df1050d-7090-4a39-826c-df7c25ca3598" 'Verify Authentication
                        objAspxPermission.bVerifyAuthentication = False
                    Case "fb934714-89ac-4a07-a445-cb91dfc80786" 'Drilldown Link
                        objAspxPermission.bDrilldownLinks = False
                End Select
            Next
        End If
        ' Uses the same session key as the employee path, so pages read one key whatever the user
        ' type.
        Session("ses_AspxFilePermission") = objAspxPermission
    End Sub
End Class
