''' <summary>
''' Builds SELECT statements for the project employee rate detail table from optional filter
''' arguments and runs them through the BaseTable helpers. Both search methods follow the same path:
''' they start from the table name read from objBaseRecordObject and add one condition for each
''' argument that differs from its default. They join those conditions with " and ", add a status
''' exclusion unless the caller turns it off, and order the rows by CreationDate.
''' GetProjectEmployeeRateDetailDataTable also lets the caller choose the columns and append join
''' clauses, and it returns the first table of the result set. GetProjectEmployeeRateDetails always
''' selects every column and hands its SQL to MyBase.Search, which returns an ArrayList. Neither
''' method stores anything between calls; each builds its SQL in local strings.
''' </summary>
Public Class ProjectEmployeeRateDetails

    Inherits BaseTable

#Region " Constructors "

    '/**************************************************************************
    ' * Class Name: Public Sub new()
    ' * 
    ' * Paramters
    ' *		none
    ' * 
    ' * Return Type:
    ' *		none
    ' * 
    ' * Description:
    ' *		constructor
    ' *	
    ' **************************************************************************/

    Public Sub New()
        ' A new ProjectEmployeeRateDetail is handed to the base constructor; this class declares
        ' no fields of its own, so any table-specific state is held by the base.
        MyBase.new(New ProjectEmployeeRateDetail())
    End Sub

#End Region

#Region " Public "

    '/**************************************************************************
    ' * Class Name: Public Function GetProjectEmployeeRateDetailDataTable
    ' * 
    ' * Paramters
    ' * gudProjectEmployeeRateDetailId		As String
    ' * gudProjectEmployeeRateId		As String
    ' * gudBillingRateCurrencyId		As String
    ' * dcBillingRate		As Decimal
    ' * dcEmployeeRate		As Decimal
    ' * gudProjectId		As String
    ' * gudEmployeeId		As String
    ' * dtStartDate		As DateTime
    ' * dtEndDate		As DateTime
    ' * gudStatusId		As String
    ' * dtStatusChangeDate		As DateTime
    ' * dtCreationDate		As DateTime
    ' * gudCreatedById		As String
    ' * dtModificationDate		As DateTime
    ' * gudModifyById		As String
    ' * gudAccountId		As String
    ' * bSelected		As Boolean
    ' * gudEmployeeRateCurrencyId		As String
    ' * strProjectEmployeeRate		As String
    ' * strBillingRateCurrency		As String
    ' * strProject		As String
    ' * strEmployee		As String
    ' * strStatus		As String
    ' * strAccount		As String
    ' * strEmployeeRateCurrency		As String
    ' * strfield		As String
    ' * strJoin		As String
    ' * 
    ' * Return Type:
    ' *		Datatable
    ' * 
    ' * Description:
    ' *		Search and return the datatable of all records of ProjectEmployeeRateDetail objects matching the set properties.  
    ' *	
    ' **************************************************************************/
    Public Function GetProjectEmployeeRateDetailDataTable(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudProjectEmployeeRateDetailId As String = "", Optional ByVal gudProjectEmployeeRateId As String = "", Optional ByVal gudBillingRateCurrencyId As String = "", Optional ByVal dcBillingRate As Decimal = 0, Optional ByVal dcEmployeeRate As Decimal = 0, Optional ByVal gudProjectId As String = "", Optional ByVal gudEmployeeId As String = "", Optional ByVal dtStartDate As DateTime = #1/1/1900#, Optional ByVal dtEndDate As DateTime = #1/1/1900#, Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As DateTime = #1/1/1900#, Optional ByVal dtCreationDate As DateTime = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As DateTime = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal bSelected As Boolean = False, Optional ByVal gudEmployeeRateCurrencyId As String = "", Optional ByVal strProjectEmployeeRate As String = "", Optional ByVal strBillingRateCurrency As String = "", Optional ByVal strProject As String = "", Optional ByVal strEmployee As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "", Optional ByVal strEmployeeRateCurrency As String = "", Optional ByVal strfield() As String = Nothing, Optional ByVal strJoin() As String = Nothing) As DataTable
        ' Each argument is a filter that is ignored while it holds its default: an empty string, a
        ' rate of zero or below, the date 1/1/1900, or False for bSelected. So a caller can never
        ' filter for exactly those values, for instance rows whose BillingRate is 0 or whose
        ' StartDate is 1/1/1900. The SQL is built as plain text in three parts: the column list
        ' with FROM, then the optional joins, then WHERE and ORDER BY. That order must be kept or
        ' the statement will not parse.
        Dim strSQL As String = " SELECT "
        Dim strTableName As String = objBaseRecordObject.GetTableName()
        Dim strWhere As String = ""
        Dim strfieldname As String
        ' With no column list the query selects every column; otherwise the names in strfield are
        ' written out in the order given, separated by commas, and FROM follows only the last one.
        If strfield Is Nothing Then
            strSQL = strSQL & " * FROM " & objBaseRecordObject.GetTableName()
        Else
            Dim intFieldIndex As Integer = 0
            For Each strfieldname In strfield
                ' Comparing the running index with the last position decides where FROM goes; for
                ' strfield = {"A", "B"} the text becomes " SELECT A, B FROM " plus the table name.
                ' Column names are inserted verbatim, so qualified names such as table.column or
                ' aliases pass straight through.
                If intFieldIndex = strfield.Count - 1 Then
                    strSQL = strSQL & strfieldname & " FROM " & objBaseRecordObject.GetTableName()
                Else
                    strSQL = strSQL & strfieldname & ", "
                End If
                intFieldIndex += 1
            Next

        End If

        ' Each join string is appended after the FROM clause, one space apart and unchanged, so it
        ' must be a complete clause such as "LEFT JOIN x ON ...". The conditions added below are
        ' all qualified with this table's name, which keeps them unambiguous when joined tables
        ' share column names.
        If Not strJoin Is Nothing Then
            Dim strJoinfield As String
            For Each strJoinfield In strJoin
                strSQL = strSQL & " " & strJoinfield
            Next
        End If

        ' Every string condition follows this pattern: the first condition gets no prefix and each
        ' later one is preceded by " and ". Single quotes in the value are doubled so that the
        ' value stays inside its quoted SQL literal. Passing gudProjectId = "P1" with all other
        ' arguments at their defaults gives " t.ProjectId = 'P1' and  t.StatusId  <> '...'", where
        ' t is the table name.
        If gudProjectEmployeeRateDetailId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".ProjectEmployeeRateDetailId = '" & gudProjectEmployeeRateDetailId.Replace("'", "''") & "'"
        End If
        If gudProjectEmployeeRateId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".ProjectEmployeeRateId = '" & gudProjectEmployeeRateId.Replace("'", "''") & "'"
        End If
        If gudBillingRateCurrencyId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".BillingRateCurrencyId = '" & gudBillingRateCurrencyId.Replace("'", "''") & "'"
        End If
        ' Rates are matched for exact equality through Utilities.SqlNumber and are written without
        ' quotes; a value of zero or below skips the filter entirely.
        If dcBillingRate > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".BillingRate = " & Utilities.SqlNumber(dcBillingRate) & ""
        End If
        If dcEmployeeRate > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".EmployeeRate = " & Utilities.SqlNumber(dcEmployeeRate) & ""
        End If
        If gudProjectId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".ProjectId = '" & gudProjectId.Replace("'", "''") & "'"
        End If
        If gudEmployeeId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".EmployeeId = '" & gudEmployeeId.Replace("'", "''") & "'"
        End If
        ' Dates are compared for equality as quoted text produced by Utilities.SqlDate; 1/1/1900
        ' is the marker for no date filter.
        If dtStartDate <> #1/1/1900# Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".StartDate = '" & Utilities.SqlDate(dtStartDate) & "'"
        End If
        If dtEndDate <> #1/1/1900# Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".EndDate = '" & Utilities.SqlDate(dtEndDate) & "'"
        End If
        If gudStatusId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".StatusId = '" & gudStatusId.Replace("'", "''") & "'"
        End If
        If dtStatusChangeDate <> #1/1/1900# Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If
        If dtCreationDate <> #1/1/1900# Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If
        If gudCreatedById.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".CreatedById = '" & gudCreatedById.Replace("'", "''") & "'"
        End If
        If dtModificationDate <> #1/1/1900# Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If
        If gudModifyById.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".ModifyById = '" & gudModifyById.Replace("'", "''") & "'"
        End If
        If gudAccountId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".AccountId = '" & gudAccountId.Replace("'", "''") & "'"
        End If
        ' Only True adds a condition, so this argument can narrow the result to rows with Selected
        ' = 1 but can never ask for unselected ones.
        If bSelected = True Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".Selected =  1"
        End If
        If gudEmployeeRateCurrencyId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".EmployeeRateCurrencyId = '" & gudEmployeeRateCurrencyId.Replace("'", "''") & "'"
        End If
        ' The name arguments below search the related lookup tables with LIKE '%text%', so any
        ' substring matches, and then keep the rows whose id is in that subquery. Only single
        ' quotes are doubled, so a % or _ in the text still acts as a LIKE wildcard.
        If strProjectEmployeeRate.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".ProjectEmployeeRateId in (Select ProjectEmployeeRateId from tblProjectEmployeeRate where Name like '%" & strProjectEmployeeRate.Replace("'", "''") & "%')"
        End If
        If strBillingRateCurrency.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".BillingRateCurrencyId in (Select BillingRateCurrencyId from tblBillingRateCurrency where Name like '%" & strBillingRateCurrency.Replace("'", "''") & "%')"
        End If
        If strProject.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".ProjectId in (Select ProjectId from tblProject where ProjectName like '%" & strProject.Replace("'", "''") & "%')"
        End If
        ' The employee name is matched against FirstName, a space and LastName joined together, so
        ' "Ann Lee" matches that full name while "Lee, Ann" does not.
        If strEmployee.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".EmployeeId in (Select EmployeeId from tblEmployee where FirstName + ' ' + LastName like '%" & strEmployee.Replace("'", "''") & "%')"
        End If
        If strStatus.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".StatusId in (Select StatusId from tblStatus where Name like '%" & strStatus.Replace("'", "''") & "%')"
        End If
        If strAccount.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".AccountId in (Select AccountId from tblAccount where Name like '%" & strAccount.Replace("'", "''") & "%')"
        End If
        If strEmployeeRateCurrency.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".EmployeeRateCurrencyId in (Select EmployeeRateCurrencyId from tblEmployeeRateCurrency where Name like '%" & strEmployeeRateCurrency.Replace("'", "''") & "%')"
        End If
        ' Unless the caller passes False, rows whose StatusId equals this one fixed id are left
        ' out. This clause is added last, so when no other filter is set it alone forms the WHERE
        ' clause.
        If (bWithOutDelete = True) Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If
        ' " where" is added only when at least one condition exists, and each condition starts
        ' with its own space, which keeps " where" and the first column name apart. With
        ' bWithOutDelete False and every other argument at its default, the query has no WHERE and
        ' returns every row.
        strSQL = strSQL & IIf(strWhere = "", "", " where") & strWhere
        ' Rows come back ordered by CreationDate ascending, the SQL default when no direction is
        ' given; rows with equal dates have no set order among themselves.
        strSQL = strSQL & " ORDER BY " & strTableName & ".CreationDate "

        Dim dtTable As DataTable
        ' Only the first table of the returned DataSet is used, which holds the result of the
        ' single SELECT built above.
        dtTable = BaseTable.GetDataSet(strSQL).Tables(0)
        Return dtTable

    End Function


    '/**************************************************************************
    ' * Class Name: Public Function GetProjectEmployeeRateDetails
    ' * 
    ' * Paramters
    ' * gudProjectEmployeeRateDetailId		As String
    ' * gudProjectEmployeeRateId		As String
    ' * gudBillingRateCurrencyId		As String
    ' * dcBillingRate		As Decimal
    ' * dcEmployeeRate		As Decimal
    ' * gudProjectId		As String
    ' * gudEmployeeId		As String
    ' * dtStartDate		As DateTime
    ' * dtEndDate		As DateTime
    ' * gudStatusId		As String
    ' * dtStatusChangeDate		As DateTime
    ' * dtCreationDate		As DateTime
    ' * gudCreatedById		As String
    ' * dtModificationDate		As DateTime
    ' * gudModifyById		As String
    ' * gudAccountId		As String
    ' * bSelected		As Boolean
    ' * gudEmployeeRateCurrencyId		As String
    ' * strProjectEmployeeRate		As String
    ' * strBillingRateCurrency		As String
    ' * strProject		As String
    ' * strEmployee		As String
    ' * strStatus		As String
    ' * strAccount		As String
    ' * strEmployeeRateCurrency		As String
    ' * 
    ' * Return Type:
    ' *		ArrayList
    ' * 
    ' * Description:
    ' *		Search and return the arraylist of all records of ProjectEmployeeRateDetail objects matching the set properties.  
    ' *	
    ' **************************************************************************/
    Public Function GetProjectEmployeeRateDetails(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudProjectEmployeeRateDetailId As String = "", Optional ByVal gudProjectEmployeeRateId As String = "", Optional ByVal gudBillingRateCurrencyId As String = "", Optional ByVal dcBillingRate As Decimal = 0, Optional ByVal dcEmployeeRate As Decimal = 0, Optional ByVal gudProjectId As String = "", Optional ByVal gudEmployeeId As String = "", Optional ByVal dtStartDate As DateTime = #1/1/1900#, Optional ByVal dtEndDate As DateTime = #1/1/1900#, Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As DateTime = #1/1/1900#, Optional ByVal dtCreationDate As DateTime = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As DateTime = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal bSelected As Boolean = False, Optional ByVal gudEmployeeRateCurrencyId As String = "", Optional ByVal strProjectEmployeeRate As String = "", Optional ByVal strBillingRateCurrency As String = "", Optional ByVal strProject As String = "", Optional ByVal strEmployee As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "", Optional ByVal strEmployeeRateCurrency As String = "") As ArrayList
        ' The filters and defaults are the same as in GetProjectEmployeeRateDetailDataTable, but
        ' the column list is fixed to * and no joins can be added, so the result always carries
        ' every column of this table and nothing else.
        Dim strSQL As String = " SELECT * FROM " & objBaseRecordObject.GetTableName()
        Dim strTableName As String = objBaseRecordObject.GetTableName()
        Dim strWhere As String = ""

        ' Conditions are built in the same order and with the same quote doubling as in the
        ' DataTable method. A change to one filter here usually needs the same change there, or
        ' the two searches will return different rows for the same arguments.
        If gudProjectEmployeeRateDetailId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".ProjectEmployeeRateDetailId = '" & gudProjectEmployeeRateDetailId.Replace("'", "''") & "'"
        End If
        If gudProjectEmployeeRateId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".ProjectEmployeeRateId = '" & gudProjectEmployeeRateId.Replace("'", "''") & "'"
        End If
        If gudBillingRateCurrencyId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".BillingRateCurrencyId = '" & gudBillingRateCurrencyId.Replace("'", "''") & "'"
        End If
        ' Zero or negative rates skip the filter, so rows with a rate of 0 cannot be found by
        ' rate.
        If dcBillingRate > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".BillingRate = " & Utilities.SqlNumber(dcBillingRate) & ""
        End If
        If dcEmployeeRate > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".EmployeeRate = " & Utilities.SqlNumber(dcEmployeeRate) & ""
        End If
        If gudProjectId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".ProjectId = '" & gudProjectId.Replace("'", "''") & "'"
        End If
        If gudEmployeeId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".EmployeeId = '" & gudEmployeeId.Replace("'", "''") & "'"
        End If
        ' 1/1/1900 means no date filter; any other date must equal the stored value as formatted
        ' by Utilities.SqlDate.
        If dtStartDate <> #1/1/1900# Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".StartDate = '" & Utilities.SqlDate(dtStartDate) & "'"
        End If
        If dtEndDate <> #1/1/1900# Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".EndDate = '" & Utilities.SqlDate(dtEndDate) & "'"
        End If
        If gudStatusId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".StatusId = '" & gudStatusId.Replace("'", "''") & "'"
        End If
        If dtStatusChangeDate <> #1/1/1900# Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If
        If dtCreationDate <> #1/1/1900# Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If
        If gudCreatedById.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".CreatedById = '" & gudCreatedById.Replace("'", "''") & "'"
        End If
        If dtModificationDate <> #1/1/1900# Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If
        If gudModifyById.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".ModifyById = '" & gudModifyById.Replace("'", "''") & "'"
        End If
        If gudAccountId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".AccountId = '" & gudAccountId.Replace("'", "''") & "'"
        End If
        ' False leaves Selected unfiltered; the DataTable method writes the same test with an
        ' extra space, which SQL ignores.
        If bSelected = True Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".Selected = 1"
        End If
        If gudEmployeeRateCurrencyId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".EmployeeRateCurrencyId = '" & gudEmployeeRateCurrencyId.Replace("'", "''") & "'"
        End If
        ' Substring match on the lookup table's name column, turned into an IN subquery on this
        ' table's id; an empty string adds nothing.
        If strProjectEmployeeRate.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".ProjectEmployeeRateId in (Select ProjectEmployeeRateId from tblProjectEmployeeRate where Name like '%" & strProjectEmployeeRate.Replace("'", "''") & "%')"
        End If
        If strBillingRateCurrency.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".BillingRateCurrencyId in (Select BillingRateCurrencyId from tblBillingRateCurrency where Name like '%" & strBillingRateCurrency.Replace("'", "''") & "%')"
        End If
        If strProject.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".ProjectId in (Select ProjectId from tblProject where ProjectName like '%" & strProject.Replace("'", "''") & "%')"
        End If
        If strEmployee.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            ' Matching runs on the first and last name joined by one space, so a surname alone or
            ' a first name alone also matches.
            strWhere = strWhere & " " & strTableName & ".EmployeeId in (Select EmployeeId from tblEmployee where FirstName + ' ' + LastName like '%" & strEmployee.Replace("'", "''") & "%')"
        End If
        If strStatus.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".StatusId in (Select StatusId from tblStatus where Name like '%" & strStatus.Replace("'", "''") & "%')"
        End If
        If strAccount.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".AccountId in (Select AccountId from tblAccount where Name like '%" & strAccount.Replace("'", "''") & "%')"
        End If
        If strEmployeeRateCurrency.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".EmployeeRateCurrencyId in (Select EmployeeRateCurrencyId from tblEmployeeRateCurrency where Name like '%" & strEmployeeRateCurrency.Replace("'", "''") & "%')"
        End If
        ' The fixed status id is excluded by default; pass bWithOutDelete False to include those
        ' rows as well.
        If (bWithOutDelete = True) Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If
        ' The WHERE clause is joined only when it is non-empty, and the sort by CreationDate
        ' follows it, so the statement stays valid for any combination of filters.
        strSQL = strSQL & IIf(strWhere = "", "", " where") & strWhere
        strSQL = strSQL & " ORDER BY " & strTableName & ".CreationDate "

        ' The finished SQL goes to MyBase.Search, and the ArrayList it returns is passed straight
        ' back to the caller.
        Return MyBase.Search(strSQL)

    End Function

#End Region


End Class
