Imports TTSL
''' <summary>
''' Builds SQL SELECT text for the project employee billing-rate history table from optional filter
''' arguments and runs it through methods inherited from BaseTable. The record object given to the
''' base in the constructor supplies, through GetTableName, both the FROM target and the prefix for
''' every column in the WHERE and ORDER BY clauses. Each query method adds one ANDed condition per
''' argument that differs from its default, doubling single quotes in string values and formatting
''' rates and dates through Utilities. Both methods can exclude one fixed StatusId and both sort by
''' CreationDate. The DataTable variant also takes a column list and join clauses and sorts
''' ascending, while the ArrayList variant adds a date-within-range filter, sorts descending and
''' returns through Search.
''' </summary>
Public Class ProjectEmployeeBillingRateHistorys
    Inherits BaseTable

    ''' <summary>
    ''' The base is handed a new ProjectEmployeeBillingRateHistory record, and the query methods
    ''' below read the table name through the inherited objBaseRecordObject.
    ''' </summary>
    Public Sub New()
        MyBase.New(New ProjectEmployeeBillingRateHistory())
    End Sub

    ''' <summary>
    ''' A filter is skipped when its argument keeps its default: strings when empty, rates when not
    ''' above zero, dates when equal to #1/1/1900#. Passing Nothing for a string filter throws when
    ''' its Length is read, so callers pass "" to skip it.
    ''' </summary>
    Public Function GetProjectEmployeeBillingRateHistoryDataTable(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudProjectEmployeeBillingRateHistoryId As String = "", Optional ByVal dcBillingRate As Decimal = 0, Optional ByVal dcEmployeeRate As Decimal = 0, Optional ByVal dtStartDate As Date = #1/1/1900#, Optional ByVal dtEnadDate As Date = #1/1/1900#, Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As Date = #1/1/1900#, Optional ByVal dtCreationDate As Date = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As Date = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "", Optional ByVal strfield() As String = Nothing, Optional ByVal strJoin() As String = Nothing, Optional ByVal gudProjectId As String = "", Optional ByVal gudEmployeeId As String = "", Optional ByVal gudWorkTypeId As String = "") As DataTable
        Dim objDataTable As DataTable
        Dim strQuery As String = " SELECT "
        ' Column names in the conditions are prefixed with this table name so they still resolve
        ' to this table when strJoin brings in other tables.
        Dim ObjTablename As String = objBaseRecordObject.GetTableName
        Dim strWhere As String = ""
		
        ' With a column list such as {"a", "b"}, the loop writes "a, " and then "b FROM T", which
        ' gives " SELECT a, b FROM T". FROM is only added after the last element.
        If strfield Is Nothing Then
            strQuery = strQuery & " * FROM " & objBaseRecordObject.GetTableName
        Else
            Dim ind As Integer = 0
            For Each Fields As String In strfield
                If ind = strfield.Count - 1 Then
                    strQuery = strQuery & Fields & " FROM " & objBaseRecordObject.GetTableName
                Else
                    strQuery = strQuery & Fields & ", "
                End If
                ind = ind + 1
            Next
        End If

		' Each join string is appended as given, after FROM and before WHERE, so it must be a
		' complete clause including its ON condition.
		If Not strJoin Is Nothing Then
            For Each Joins As String In strJoin
                strQuery = strQuery & " " & Joins
            Next

		End If
		
        ' IIf adds " and " only once strWhere already holds a condition. For example, ProjectId
        ' "P1" and EmployeeId "E'1" build " T.ProjectId = 'P1' and  T.EmployeeId = 'E''1'", with
        ' the quote doubled.
        If gudProjectId.Length > 0 Then
            strWhere += Microsoft.VisualBasic.IIf(strWhere = "", "", " and ") & " " & ObjTablename & ".ProjectId = '" & Replace(gudProjectId, "'", "''") & "'"
        End If

        If gudProjectEmployeeBillingRateHistoryId.Length > 0 Then
            strWhere += Microsoft.VisualBasic.IIf(strWhere = "", "", " and ") & " " & ObjTablename & ".ProjectEmployeeBillingRateHistoryId = '" & Replace(gudProjectEmployeeBillingRateHistoryId, "'", "''") & "'"
        End If

        If gudEmployeeId.Length > 0 Then
            strWhere += Microsoft.VisualBasic.IIf(strWhere = "", "", " and ") & " " & ObjTablename & ".EmployeeId = '" & Replace(gudEmployeeId, "'", "''") & "'"
        End If

        If gudWorkTypeId.Length > 0 Then
            strWhere += Microsoft.VisualBasic.IIf(strWhere = "", "", " and ") & " " & ObjTablename & ".WorkTypeId = '" & Replace(gudWorkTypeId, "'", "''") & "'"
        End If

        ' Only positive rates filter, so a rate of zero or below can never be matched exactly;
        ' SqlNumber produces the unquoted numeric literal.
        If dcBillingRate > 0 Then
            strWhere += Microsoft.VisualBasic.IIf(strWhere = "", "", " and ") & " " & ObjTablename & ".BillingRate = " & Utilities.SqlNumber(dcBillingRate) & ""
        End If

        If dcEmployeeRate > 0 Then
            strWhere += Microsoft.VisualBasic.IIf(strWhere = "", "", " and ") & " " & ObjTablename & ".EmployeeRate = " & Utilities.SqlNumber(dcEmployeeRate) & ""
        End If

        ' Dates are matched by equality on the SqlDate text. Because #1/1/1900# means "no filter",
        ' that day itself cannot be searched for.
        If dtStartDate <> #1/1/1900# Then
            strWhere += Microsoft.VisualBasic.IIf(strWhere = "", "", " and ") & " " & ObjTablename & ".StartDate = '" & Utilities.SqlDate(dtStartDate) & "'"
        End If

        If dtEnadDate <> #1/1/1900# Then
            strWhere += Microsoft.VisualBasic.IIf(strWhere = "", "", " and ") & " " & ObjTablename & ".EnadDate = '" & Utilities.SqlDate(dtEnadDate) & "'"
        End If

        If gudStatusId.Length > 0 Then
            strWhere += Microsoft.VisualBasic.IIf(strWhere = "", "", " and ") & " " & ObjTablename & ".StatusId = '" & Replace(gudStatusId, "'", "''") & "'"
        End If

        If dtStatusChangeDate <> #1/1/1900# Then
            strWhere += Microsoft.VisualBasic.IIf(strWhere = "", "", " and ") & " " & ObjTablename & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If

        If dtCreationDate <> #1/1/1900# Then
            strWhere += Microsoft.VisualBasic.IIf(strWhere = "", "", " and ") & " " & ObjTablename & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If

        If gudCreatedById.Length > 0 Then
            strWhere += Microsoft.VisualBasic.IIf(strWhere = "", "", " and ") & " " & ObjTablename & ".CreatedById = '" & Replace(gudCreatedById, "'", "''") & "'"
        End If

        If dtModificationDate <> #1/1/1900# Then
            strWhere += Microsoft.VisualBasic.IIf(strWhere = "", "", " and ") & " " & ObjTablename & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If

        If gudModifyById.Length > 0 Then
            strWhere += Microsoft.VisualBasic.IIf(strWhere = "", "", " and ") & " " & ObjTablename & ".ModifyById = '" & Replace(gudModifyById, "'", "''") & "'"
        End If

        If gudAccountId.Length > 0 Then
            strWhere += Microsoft.VisualBasic.IIf(strWhere = "", "", " and ") & " " & ObjTablename & ".AccountId = '" & Replace(gudAccountId, "'", "''") & "'"
        End If

        ' Matches any status whose Name contains strStatus, for example "act" in any position.
        ' Only quotes are escaped, so % or _ typed by a caller still act as LIKE wildcards.
        If strStatus.Length > 0 Then
            strWhere += Microsoft.VisualBasic.IIf(strWhere = "", "", " and ") & " " & ObjTablename & ".StatusId in (Select StatusId from tblStatus where Name like '%" & Replace(strStatus, "'", "''") & "%')"
        End If

        ' Works like the status name filter, but against account names in tblAccount.
        If strAccount.Length > 0 Then
            strWhere += Microsoft.VisualBasic.IIf(strWhere = "", "", " and ") & " " & ObjTablename & ".AccountId in (Select AccountId from tblAccount where Name like '%" & Replace(strAccount, "'", "''") & "%')"
        End If

        ' This condition is added last, so it applies even when no other filter is given. Under
        ' SQL rules, rows whose StatusId is NULL also fail a <> test and are left out.
        If bWithOutDelete Then
            strWhere += Microsoft.VisualBasic.IIf(strWhere = "", "", " and ")
            strWhere += " " & ObjTablename & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If

        ' " where" has no trailing space because every condition in strWhere already starts with
        ' one.
        strQuery = strQuery + Microsoft.VisualBasic.IIf(strWhere = "", "", " where") + strWhere

        ' Rows come back oldest first here, while GetProjectEmployeeBillingRateHistorys sorts
        ' newest first.
        strQuery = strQuery & " ORDER BY " & ObjTablename & ".CreationDate "
        ' Only the first result table is returned. Extra statements carried in through strJoin
        ' would not reach the caller.
        objDataTable = GetDataSet(strQuery).Tables(0)

        Return objDataTable
    End Function

    ''' <summary>
    ''' This method takes the same filters as GetProjectEmployeeBillingRateHistoryDataTable except
    ''' the column list and joins, and it adds dtBetweenDate. It always selects every column of this
    ''' table only, and returns whatever the inherited Search yields for the finished query.
    ''' </summary>
    Public Function GetProjectEmployeeBillingRateHistorys(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudProjectEmployeeBillingRateHistoryId As String = "", Optional ByVal dcBillingRate As Decimal = 0, Optional ByVal dcEmployeeRate As Decimal = 0, Optional ByVal dtStartDate As Date = #1/1/1900#, Optional ByVal dtEnadDate As Date = #1/1/1900#, _
    Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As Date = #1/1/1900#, Optional ByVal dtCreationDate As Date = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As Date = #1/1/1900#, _
    Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "", Optional ByVal gudProjectId As String = "", _
    Optional ByVal gudEmployeeId As String = "", Optional ByVal gudWorkTypeId As String = "", Optional ByVal dtBetweenDate As Date = #1/1/1900#) As ArrayList
        Dim strQuery As String = " SELECT * FROM " & objBaseRecordObject.GetTableName
        Dim ObjTablename As String = objBaseRecordObject.GetTableName
        Dim strWhere As String = ""

        ' The project, employee and work-type conditions come first here, unlike the DataTable
        ' variant. Because every condition is ANDed, the order does not change which rows match.
        If gudProjectId.Length > 0 Then
            strWhere += Microsoft.VisualBasic.IIf(strWhere = "", "", " and ") & " " & ObjTablename & ".ProjectId = '" & Replace(gudProjectId, "'", "''") & "'"
        End If
        If gudEmployeeId.Length > 0 Then
            strWhere += Microsoft.VisualBasic.IIf(strWhere = "", "", " and ") & " " & ObjTablename & ".EmployeeId = '" & Replace(gudEmployeeId, "'", "''") & "'"
        End If
        If gudWorkTypeId.Length > 0 Then
            strWhere += Microsoft.VisualBasic.IIf(strWhere = "", "", " and ") & " " & ObjTablename & ".WorkTypeId = '" & Replace(gudWorkTypeId, "'", "''") & "'"
        End If

        If gudProjectEmployeeBillingRateHistoryId.Length > 0 Then
            strWhere += Microsoft.VisualBasic.IIf(strWhere = "", "", " and ") & " " & ObjTablename & ".ProjectEmployeeBillingRateHistoryId = '" & Replace(gudProjectEmployeeBillingRateHistoryId, "'", "''") & "'"
        End If

        If dcBillingRate > 0 Then
            strWhere += Microsoft.VisualBasic.IIf(strWhere = "", "", " and ") & " " & ObjTablename & ".BillingRate = " & Utilities.SqlNumber(dcBillingRate) & ""
        End If

        If dcEmployeeRate > 0 Then
            strWhere += Microsoft.VisualBasic.IIf(strWhere = "", "", " and ") & " " & ObjTablename & ".EmployeeRate = " & Utilities.SqlNumber(dcEmployeeRate) & ""
        End If

        If dtStartDate <> #1/1/1900# Then
            strWhere += Microsoft.VisualBasic.IIf(strWhere = "", "", " and ") & " " & ObjTablename & ".StartDate = '" & Utilities.SqlDate(dtStartDate) & "'"
        End If

        If dtEnadDate <> #1/1/1900# Then
            strWhere += Microsoft.VisualBasic.IIf(strWhere = "", "", " and ") & " " & ObjTablename & ".EnadDate = '" & Utilities.SqlDate(dtEnadDate) & "'"
        End If


        ' Keeps rows whose range covers the given day, with both ends inclusive. A day D matches
        ' StartDate D or EnadDate D, but not a row starting the day after D. This condition can be
        ' combined with the exact StartDate and EnadDate filters above.
        If dtBetweenDate <> #1/1/1900# Then
            strWhere += Microsoft.VisualBasic.IIf(strWhere = "", "", " and ") & " " & ObjTablename & ".StartDate <= '" & Utilities.SqlDate(dtBetweenDate) & "' and " & ObjTablename & ".EnadDate >= '" & Utilities.SqlDate(dtBetweenDate) & "'"
        End If

        If gudStatusId.Length > 0 Then
            strWhere += Microsoft.VisualBasic.IIf(strWhere = "", "", " and ") & " " & ObjTablename & ".StatusId = '" & Replace(gudStatusId, "'", "''") & "'"
        End If

        If dtStatusChangeDate <> #1/1/1900# Then
            strWhere += Microsoft.VisualBasic.IIf(strWhere = "", "", " and ") & " " & ObjTablename & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If

        If dtCreationDate <> #1/1/1900# Then
            strWhere += Microsoft.VisualBasic.IIf(strWhere = "", "", " and ") & " " & ObjTablename & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If

        If gudCreatedById.Length > 0 Then
            strWhere += Microsoft.VisualBasic.IIf(strWhere = "", "", " and ") & " " & ObjTablename & ".CreatedById = '" & Replace(gudCreatedById, "'", "''") & "'"
        End If

        If dtModificationDate <> #1/1/1900# Then
            strWhere += Microsoft.VisualBasic.IIf(strWhere = "", "", " and ") & " " & ObjTablename & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If

        If gudModifyById.Length > 0 Then
            strWhere += Microsoft.VisualBasic.IIf(strWhere = "", "", " and ") & " " & ObjTablename & ".ModifyById = '" & Replace(gudModifyById, "'", "''") & "'"
        End If

        If gudAccountId.Length > 0 Then
            strWhere += Microsoft.VisualBasic.IIf(strWhere = "", "", " and ") & " " & ObjTablename & ".AccountId = '" & Replace(gudAccountId, "'", "''") & "'"
        End If

        If strStatus.Length > 0 Then
            strWhere += Microsoft.VisualBasic.IIf(strWhere = "", "", " and ") & " " & ObjTablename & ".StatusId in (Select StatusId from tblStatus where Name like '%" & Replace(strStatus, "'", "''") & "%')"
        End If

        If strAccount.Length > 0 Then
            strWhere += Microsoft.VisualBasic.IIf(strWhere = "", "", " and ") & " " & ObjTablename & ".AccountId in (Select AccountId from tblAccount where Name like '%" & Replace(strAccount, "'", "''") & "%')"
        End If



        ' This appends the same fixed-StatusId exclusion as the DataTable variant, again after all
        ' other conditions.
        If bWithOutDelete Then
            strWhere += Microsoft.VisualBasic.IIf(strWhere = "", "", " and ")
            strWhere += " " & ObjTablename & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If

        strQuery = strQuery + Microsoft.VisualBasic.IIf(strWhere = "", "", " where") + strWhere

        ' DESC puts the most recently created history rows first.
        strQuery = strQuery & " ORDER BY " & ObjTablename & ".CreationDate DESC "


        Return Search(strQuery)
    End Function


End Class
