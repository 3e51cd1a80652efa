''' <summary>
''' Builds SQL SELECT queries against the time-off policy table from optional filter arguments and
''' runs them through the BaseTable helpers. The constructor hands the base a new TimeOffPolicy.
''' Both query methods take the table name from the base record object's GetTableName and qualify
''' every filtered column with it. Each non-empty string or non-sentinel date adds one condition,
''' conditions are joined with "and", a fixed StatusId is excluded by default, and rows come back
''' newest CreationDate first. GetTimeOffPolicyDataTable also takes a column list and join fragments
''' and returns a DataTable, while GetTimeOffPolicys always selects every column and returns the
''' ArrayList from the base Search.
''' </summary>
Public Class TimeOffPolicys
    Inherits BaseTable

    Sub New()
        MyBase.New(New TimeOffPolicy)
    End Sub


    ''' <summary>
    ''' Empty strings and #1/1/1900# mean "not set". For example, strName "Sick" and gudAccountId
    ''' "A1" with other defaults on table T give " SELECT * FROM T where  T.Name like '%Sick%' and
    ''' T.AccountId = 'A1' and  T.StatusId  &lt;&gt; '&lt;fixed id&gt;' ORDER BY T.CreationDate
    ''' DESC".
    ''' </summary>
    Public Function GetTimeOffPolicyDataTable(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudTimeOffPolicyId As String = "", Optional ByVal strName As String = "", Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As Date = #1/1/1900#, Optional ByVal dtCreationDate As Date = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As Date = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "", Optional ByVal strfield() As String = Nothing, Optional ByVal strJoin() As String = Nothing) As DataTable

        Dim strSql As String = " SELECT "
        Dim strTableName As String = objBaseRecordObject.GetTableName
        Dim strWhere As String = ""

        ' With no column list every column is selected. Otherwise the items are joined with ", ",
        ' so {"Name","AccountId"} gives " SELECT Name, AccountId FROM T".
        If (strfield Is Nothing) Then
            strSql = strSql & " * FROM " & objBaseRecordObject.GetTableName
        Else
            Dim i As Int32 = 0

            For Each strArr As String In strfield
                ' The counter is compared to the last index so that FROM follows only the final
                ' column.
                If i = strfield.Count - 1 Then
                    strSql = strSql & strArr & " FROM " & objBaseRecordObject.GetTableName
                Else
                    strSql = strSql & strArr & ", "
                End If

                i += 1
            Next
        End If

        ' Join fragments are appended verbatim after FROM and before WHERE, so each must be a
        ' complete clause. Qualifying the filters with the table name keeps them unambiguous when
        ' joined tables share column names.
        If (Not strJoin Is Nothing) Then
            For Each strArr As String In strJoin
                strSql = strSql & " " & strArr
            Next

        End If

        ' The IIf adds " and " only once a condition already exists. Doubling single quotes keeps
        ' the value inside its SQL string literal.
        If gudTimeOffPolicyId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".TimeOffPolicyId = '" & Replace(gudTimeOffPolicyId, "'", "''") & "'"
        End If
        If strName.Length > 0 Then
            ' Wrapping the name in % makes this a substring match, and any % or _ in the input
            ' also acts as a wildcard.
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".Name like '%" & Replace(strName, "'", "''") & "%'"
        End If
        If gudStatusId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".StatusId = '" & Replace(gudStatusId, "'", "''") & "'"
        End If
        ' Date filters require an exact match on the value formatted by Utilities.SqlDate. A date
        ' of exactly 1/1/1900 cannot be filtered for, because it is the unset marker.
        If dtStatusChangeDate <> #1/1/1900# Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If
        If dtCreationDate <> #1/1/1900# Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If
        If gudCreatedById.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".CreatedById = '" & Replace(gudCreatedById, "'", "''") & "'"
        End If
        If dtModificationDate <> #1/1/1900# Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If
        If gudModifyById.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".ModifyById = '" & Replace(gudModifyById, "'", "''") & "'"
        End If
        If gudAccountId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".AccountId = '" & Replace(gudAccountId, "'", "''") & "'"
        End If
        If strStatus.Length > 0 Then
            ' Status names are matched by substring through an IN subquery, so several statuses
            ' can qualify. If gudStatusId is also given, both conditions must hold.
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".StatusId in (Select StatusId from tblStatus where Name like '%" & Replace(strStatus, "'", "''") & "%')"
        End If
        If strAccount.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".AccountId in (Select AccountId from tblAccount where Name like '%" & Replace(strAccount, "'", "''") & "%')"
        End If

        ' Because this defaults to True, the exclusion is added even when no other filter is set.
        ' The WHERE clause is therefore empty only when the caller passes False.
        If bWithOutDelete Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If

        ' " where" is added only when conditions exist, and each condition already starts with a
        ' space.
        strSql = strSql & IIf(strWhere = "", "", " where") & strWhere & " ORDER BY " & strTableName & ".CreationDate  DESC"
        Return MyBase.GetDataSet(strSql).Tables(0)

    End Function


    ''' <summary>
    ''' This method applies the same filters as GetTimeOffPolicyDataTable, without the column list
    ''' and joins. Any change to a filter has to be made in both methods to keep their results
    ''' consistent.
    ''' </summary>
    Public Function GetTimeOffPolicys(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudTimeOffPolicyId As String = "", Optional ByVal strName As String = "", Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As Date = #1/1/1900#, Optional ByVal dtCreationDate As Date = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As Date = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "") As ArrayList

        Dim strSql As String = " SELECT * FROM " & objBaseRecordObject.GetTableName
        Dim strTableName As String = objBaseRecordObject.GetTableName
        Dim strWhere As String = ""

        If gudTimeOffPolicyId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".TimeOffPolicyId = '" & Replace(gudTimeOffPolicyId, "'", "''") & "'"
        End If
        If strName.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".Name like '%" & Replace(strName, "'", "''") & "%'"
        End If
        If gudStatusId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".StatusId = '" & Replace(gudStatusId, "'", "''") & "'"
        End If
        If dtStatusChangeDate <> #1/1/1900# Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If
        If dtCreationDate <> #1/1/1900# Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If
        If gudCreatedById.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".CreatedById = '" & Replace(gudCreatedById, "'", "''") & "'"
        End If
        If dtModificationDate <> #1/1/1900# Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If
        If gudModifyById.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".ModifyById = '" & Replace(gudModifyById, "'", "''") & "'"
        End If
        If gudAccountId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".AccountId = '" & Replace(gudAccountId, "'", "''") & "'"
        End If
        If strStatus.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".StatusId in (Select StatusId from tblStatus where Name like '%" & Replace(strStatus, "'", "''") & "%')"
        End If
        If strAccount.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".AccountId in (Select AccountId from tblAccount where Name like '%" & Replace(strAccount, "'", "''") & "%')"
        End If

        If bWithOutDelete Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If

        strSql = strSql & IIf(strWhere = "", "", " where") & strWhere & " ORDER BY " & strTableName & ".CreationDate  DESC"
        Return MyBase.Search(strSql)

    End Function

End Class
