''' <summary>
''' Builds filtered SELECT statements over the project setup table and returns the rows, either as a
''' DataTable or as an ArrayList. Both public methods follow the same path: start with a SELECT, add
''' one condition per supplied filter argument joined by " and ", add the " where" keyword only if
''' any condition exists, and sort newest first by CreationDate. The table name comes from
''' objBaseRecordObject. The finished SQL text goes to the inherited GetDataSet or Search. Text
''' arguments go through SqlText before being placed inside quoted literals, so the two methods
''' build identical WHERE clauses from identical arguments.
''' </summary>
Public Class ProjectSetups
    Inherits BaseTable

    #Region "Constructors"
    ''' <summary>
    ''' Hands a new ProjectSetup to the BaseTable constructor; it is the only record object this
    ''' class supplies, and both query methods below take their table name from objBaseRecordObject.
    ''' </summary>
    Public Sub New()
        MyBase.New(New ProjectSetup())
    End Sub
    #End Region

    #Region "Functions"

    ''' <summary>
    ''' Doubles every single quote so a value can sit inside a '...' SQL literal, e.g. O'Brien
    ''' becomes O''Brien; the caller still adds the surrounding quotes.
    ''' </summary>
    Private Shared Function SqlText(ByVal strValue As String) As String
        Return Replace(strValue, "'", "''")
    End Function

#Region "Function GetProjectSetups"

    'IVY_ID~6a5829ee-5bc7-41f6-9de1-cfff9c73f62c~Gets All Projects
    'Gets the all projects.
    '<returns>Datatable containing all projects.</returns>
    '<remarks>
    '**************************************************************
    '** Purpose: Get the projects from the database
    '** Inputs : [bWithOutDelete] [gudProjectSetupId] [bAutoGenerateProjectCode]  [bShowCompletedProjectInProjectList] 
    '** [bShowClientDepartmentInProject] [bIncludeCurrentYearInProjectCode] [bAutomaticallyIncludeAdministratorInProjectTeam]
    '**[bShowDisableProjectInReport] [bProjectTemplateMandatory] [strProjectCodePrefix] [gudStatusId] [dtStatusChangeDate]
    '**[dtCreationDate] [gudCreatedById] [dtModificationDate] [gudModifyById] [gudAccountId] [strStatus] [strAccount]
    '** Returns: Datatable
    '**************************************************************
    '</remarks>
#End Region

    ''' <summary>
    ''' Unlike GetProjectSetups, this variant lets the caller choose the selected columns (strfield)
    ''' and append raw join clauses (strJoin), and it returns the first table of the result set;
    ''' every other argument filters exactly as in GetProjectSetups.
    ''' </summary>
    Public Function GetProjectSetupDataTable(Optional ByVal bWithOutDelete As [Boolean] = True, Optional ByVal gudProjectSetupId As String = "", Optional ByVal bAutoGenerateProjectCode As [Boolean] = False, Optional ByVal bShowCompletedProjectInProjectList As [Boolean] = False, Optional ByVal bShowClientDepartmentInProject As [Boolean] = False, Optional ByVal bIncludeCurrentYearInProjectCode As [Boolean] = False, Optional ByVal bAutomaticallyIncludeAdministratorInProjectTeam As [Boolean] = False, Optional ByVal bShowDisableProjectInReport As [Boolean] = False, Optional ByVal bProjectTemplateMandatory As [Boolean] = False, Optional ByVal strProjectCodePrefix As String = "", Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As DateTime = Nothing, Optional ByVal dtCreationDate As DateTime = Nothing, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As DateTime = Nothing, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "", Optional ByVal strfield() As String = Nothing, Optional ByVal strJoin() As String = Nothing) As DataTable
        Dim objDataTable As DataTable
        ' The statement is built in a fixed order: SELECT list, FROM, joins, optional WHERE, then
        ' ORDER BY, so joins must be added before the WHERE text is appended.
        Dim strSQLString As String = " SELECT "
        Dim strTableName As String = Me.objBaseRecordObject.GetTableName()
        Dim strWhere As String = ""
        ' With no column list, all columns are selected; otherwise the items are written in the
        ' order given.
        If strfield Is Nothing Then
            strSQLString &= " * FROM " & Me.objBaseRecordObject.GetTableName()
        Else
            Dim i As Integer = 0
            For Each item As String In strfield
                ' Only the last item is followed by FROM instead of a comma, e.g. {"A","B"} yields
                ' " SELECT A, B FROM <table>".
                If i = strfield.Count - 1 Then
                    strSQLString &= item & " FROM " & Me.objBaseRecordObject.GetTableName()
                Else
                    strSQLString &= item & ", "
                End If
                i = i + 1
            Next
        End If
        ' Each join string is appended after FROM with one leading space and no other processing,
        ' so it must be complete SQL such as "inner join ... on ...".
        If Not strJoin Is Nothing Then
            For Each item As String In strJoin
                strSQLString &= " " & item
            Next
        End If
        ' Each filter below uses the same pattern: an empty string, False, or a default date adds
        ' nothing; otherwise the condition is appended, preceded by " and " only when strWhere
        ' already holds a condition.
        If (gudProjectSetupId.Length > 0) Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".ProjectSetupId = '" & SqlText(gudProjectSetupId) & "'"
        End If

        ' A boolean flag can only narrow to "= 1": passing False skips the condition entirely
        ' rather than adding "= 0", so rows with the column set to 0 cannot be selected this way.
        If (bAutoGenerateProjectCode) Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".AutoGenerateProjectCode = " & If(bAutoGenerateProjectCode, "1", "0") & ""
        End If

        If (bShowCompletedProjectInProjectList) Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".ShowCompletedProjectInProjectList = " & If(bShowCompletedProjectInProjectList, "1", "0") & ""
        End If

        If (bShowClientDepartmentInProject) Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".ShowClientDepartmentInProject = " & If(bShowClientDepartmentInProject, "1", "0") & ""
        End If

        If (bIncludeCurrentYearInProjectCode) Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".IncludeCurrentYearInProjectCode = " & If(bIncludeCurrentYearInProjectCode, "1", "0") & ""
        End If

        If (bAutomaticallyIncludeAdministratorInProjectTeam) Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".AutomaticallyIncludeAdministratorInProjectTeam = " & If(bAutomaticallyIncludeAdministratorInProjectTeam, "1", "0") & ""
        End If

        If (bShowDisableProjectInReport) Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".ShowDisableProjectInReport = " & If(bShowDisableProjectInReport, "1", "0") & ""
        End If

        If (bProjectTemplateMandatory) Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".ProjectTemplateMandatory = " & If(bProjectTemplateMandatory, "1", "0") & ""
        End If

        ' Despite the parameter name, this is a contains match because the value is wrapped in %
        ' on both sides, e.g. "PR" matches codes "PR01" and "XPR".
        If (strProjectCodePrefix.Length > 0) Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".ProjectCodePrefix like '%" & SqlText(strProjectCodePrefix) & "%'"
        End If

        If (gudStatusId.Length > 0) Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".StatusId = '" & SqlText(gudStatusId) & "'"
        End If

        ' An omitted DateTime defaults to Nothing, which is DateTime.MinValue, so only a real date
        ' adds the condition; the match is equality on the text that Utilities.SqlDate produces.
        If (dtStatusChangeDate <> Nothing) Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If

        If (dtCreationDate <> Nothing) Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If

        If (gudCreatedById.Length > 0) Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".CreatedById = '" & SqlText(gudCreatedById) & "'"
        End If

        If (dtModificationDate <> Nothing) Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If

        If (gudModifyById.Length > 0) Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".ModifyById = '" & SqlText(gudModifyById) & "'"
        End If

        If (gudAccountId.Length > 0) Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".AccountId = '" & SqlText(gudAccountId) & "'"
        End If

        ' Filters by status name through a subquery on tblStatus, using a contains match, so one
        ' name fragment can match several StatusId values.
        If (strStatus.Length > 0) Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".StatusId in (Select StatusId from tblStatus where Name like '%" & SqlText(strStatus) & "%')"
        End If

        If (strAccount.Length > 0) Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".AccountId in (Select AccountId from tblAccount where Name like '%" & SqlText(strAccount) & "%')"
        End If
        ' On by default, so callers get rows whose StatusId differs from this fixed identifier
        ' unless they pass False; it is added last and is combined with " and " like the other
        ' filters.
        If (bWithOutDelete) Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere += " " & strTableName & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"

        End If
        ' strWhere already starts with a space, so " where" needs none after it; e.g.
        ' gudAccountId="A1" alone, with bWithOutDelete=False, gives " SELECT * FROM T where
        ' T.AccountId = 'A1'".
        strSQLString = strSQLString & IIf(strWhere = "", "", " where") & strWhere
        ' Newest rows by CreationDate come first, for every combination of filters.
        strSQLString &= " ORDER BY " & strTableName & ".CreationDate  DESC"
        ' Only the first table of the returned DataSet is used; any further result sets are
        ' ignored.
        objDataTable = GetDataSet(strSQLString).Tables(0)
        Return objDataTable
    End Function

    'IVY_ID~b42037d2-02d7-4a2a-8ef8-ac3539ff5ba3~Gets All Projects
    'Gets the all projects.
    '<returns>ArrayList of all projects.</returns>
    '<remarks>
    '**************************************************************
    '** Purpose: Get the projects from the database
    '** Inputs : [bWithOutDelete] [gudProjectSetupId] [bAutoGenerateProjectCode]  [bShowCompletedProjectInProjectList] 
    '** [bShowClientDepartmentInProject] [bIncludeCurrentYearInProjectCode] [bAutomaticallyIncludeAdministratorInProjectTeam]
    '**[bShowDisableProjectInReport] [bProjectTemplateMandatory] [strProjectCodePrefix] [gudStatusId] [dtStatusChangeDate]
    '**[dtCreationDate] [gudCreatedById] [dtModificationDate] [gudModifyById] [gudAccountId] [strStatus] [strAccount]
    '** Returns: Array List
    '**************************************************************
    '</remarks>
    Public Function GetProjectSetups(Optional ByVal bWithOutDelete As [Boolean] = True, Optional ByVal gudProjectSetupId As String = "", Optional ByVal bAutoGenerateProjectCode As [Boolean] = False, Optional ByVal bShowCompletedProjectInProjectList As [Boolean] = False, Optional ByVal bShowClientDepartmentInProject As [Boolean] = False, Optional ByVal bIncludeCurrentYearInProjectCode As [Boolean] = False, Optional ByVal bAutomaticallyIncludeAdministratorInProjectTeam As [Boolean] = False, Optional ByVal bShowDisableProjectInReport As [Boolean] = False, Optional ByVal bProjectTemplateMandatory As [Boolean] = False, Optional ByVal strProjectCodePrefix As String = "", Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As DateTime = Nothing, Optional ByVal dtCreationDate As DateTime = Nothing, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As DateTime = Nothing, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "") As ArrayList

        ' Always selects every column of the project setup table, with no join support, because
        ' the result is handed to Search rather than read as a raw DataTable.
        Dim strSQLString As String = " SELECT * FROM " & Me.objBaseRecordObject.GetTableName()
        Dim strTableName As String = Me.objBaseRecordObject.GetTableName()
        Dim strWhere As String = ""
        ' The filters below mirror GetProjectSetupDataTable one for one, so a change to one
        ' method's WHERE logic must be repeated in the other to keep both returning the same rows.
        If (gudProjectSetupId.Length > 0) Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".ProjectSetupId = '" & SqlText(gudProjectSetupId) & "'"
        End If

        ' As in the DataTable variant, True adds "= 1" and False adds no condition at all.
        If (bAutoGenerateProjectCode) Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".AutoGenerateProjectCode = " & If(bAutoGenerateProjectCode, "1", "0") & ""
        End If

        If (bShowCompletedProjectInProjectList) Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".ShowCompletedProjectInProjectList = " & If(bShowCompletedProjectInProjectList, "1", "0") & ""
        End If

        If (bShowClientDepartmentInProject) Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".ShowClientDepartmentInProject = " & If(bShowClientDepartmentInProject, "1", "0") & ""
        End If

        If (bIncludeCurrentYearInProjectCode) Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".IncludeCurrentYearInProjectCode = " & If(bIncludeCurrentYearInProjectCode, "1", "0") & ""
        End If

        If (bAutomaticallyIncludeAdministratorInProjectTeam) Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".AutomaticallyIncludeAdministratorInProjectTeam = " & If(bAutomaticallyIncludeAdministratorInProjectTeam, "1", "0") & ""
        End If

        If (bShowDisableProjectInReport) Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".ShowDisableProjectInReport = " & If(bShowDisableProjectInReport, "1", "0") & ""
        End If

        If (bProjectTemplateMandatory) Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".ProjectTemplateMandatory = " & If(bProjectTemplateMandatory, "1", "0") & ""
        End If

        If (strProjectCodePrefix.Length > 0) Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".ProjectCodePrefix like '%" & SqlText(strProjectCodePrefix) & "%'"
        End If

        If (gudStatusId.Length > 0) Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".StatusId = '" & SqlText(gudStatusId) & "'"
        End If

        ' DateTime.MinValue, the default, means "no filter" for this and the other two date
        ' arguments.
        If (dtStatusChangeDate <> Nothing) Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If

        If (dtCreationDate <> Nothing) Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If

        If (gudCreatedById.Length > 0) Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".CreatedById = '" & SqlText(gudCreatedById) & "'"
        End If

        If (dtModificationDate <> Nothing) Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If

        If (gudModifyById.Length > 0) Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".ModifyById = '" & SqlText(gudModifyById) & "'"
        End If

        If (gudAccountId.Length > 0) Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".AccountId = '" & SqlText(gudAccountId) & "'"
        End If

        If (strStatus.Length > 0) Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".StatusId in (Select StatusId from tblStatus where Name like '%" & SqlText(strStatus) & "%')"
        End If

        If (strAccount.Length > 0) Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".AccountId in (Select AccountId from tblAccount where Name like '%" & SqlText(strAccount) & "%')"
        End If
        ' The same default exclusion of one fixed StatusId as in GetProjectSetupDataTable; pass
        ' False to include those rows.
        If (bWithOutDelete) Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere += " " & strTableName & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"

        End If

        ' Produces " SELECT * FROM T" with no WHERE when every argument is left at its default and
        ' bWithOutDelete is False.
        strSQLString = strSQLString & IIf(strWhere = "", "", " where") & strWhere
        strSQLString &= " ORDER BY " & strTableName & ".CreationDate  DESC"
        ' The SQL text is passed to the inherited Search, whose ArrayList becomes this method's
        ' result.
        Return Me.Search(strSQLString)
    End Function

    #End Region

End Class
