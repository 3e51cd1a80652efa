Imports TTSL

''' <summary>
''' Query helper for HolidayType rows built on BaseTable. Both methods assemble one SQL string from
''' whichever optional filters are set. They then run it through inherited members.
''' </summary>
Public Class HolidayTypes
    Inherits BaseTable

#Region "Holiday-function"

    ''' <summary>
    ''' Hands BaseTable a new HolidayType record. The queries below read their table name from
    ''' objBaseRecordObject.GetTableName.
    ''' </summary>
    Public Sub New()
        MyBase.New(New HolidayType())
    End Sub

    ''' <summary>
    ''' Returns the first result table as a DataTable. Each string filter applies only when it is
    ''' non-empty, and each date filter only when it differs from #1/1/1900#, so that exact date can
    ''' never be searched for. All active filters are combined with and. strfield picks the columns
    ''' and strJoin adds clauses, neither of which GetHolidayTypes offers.
    ''' </summary>
    Public Function GetHolidayTypeDataTable(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudHolidayTypeId As String = "", Optional ByVal strName As String = "", Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As Date = #1/1/1900#, Optional ByVal dtCreationDate As Date = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As Date = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "", Optional ByVal strfield() As String = Nothing, Optional ByVal strJoin() As String = Nothing) As DataTable
        Dim strSQL As String = " SELECT "
        Dim strTblName As String = objBaseRecordObject.GetTableName
        Dim strWhere As String = ""
        ' With no field list, the query selects every column.
        If strfield Is Nothing Then
            strSQL += " * FROM " & objBaseRecordObject.GetTableName
        Else
            Dim i As Integer = 0
            For Each x As String In strfield
                ' The last entry is followed by FROM instead of a comma. For fields {"A", "B"} and
                ' table T, the text becomes " SELECT A, B FROM T".
                If i = strfield.Count - 1 Then
                    strSQL += "" & x & " FROM " & objBaseRecordObject.GetTableName
                Else
                    strSQL += "" & x & ", "
                End If
                i = i + 1
            Next
        End If
        ' Join strings are appended verbatim after FROM and before any WHERE, so each must be a
        ' complete clause including its own condition.
        If strJoin IsNot Nothing Then
            For Each y As String In strJoin
                strSQL &= " " & y
            Next
        End If
        If gudHolidayTypeId.Length > 0 Then
            ' IIf puts " and " before every condition except the first. Embedded single quotes are
            ' doubled so the value stays inside its quoted literal.
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTblName & ".HolidayTypeId = '" & gudHolidayTypeId.Replace("'", "''") & "'"
        End If
        If strName.Length > 0 Then
            ' Name matches by substring, so "Sick" also finds "Sick leave".
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTblName & ".Name like '%" & strName.Replace("'", "''") & "%'"
        End If
        If gudStatusId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTblName & ".StatusId = '" & gudStatusId.Replace("'", "''") & "'"
        End If
        If dtStatusChangeDate <> #1/1/1900# Then
            ' Date filters test exact equality against the value formatted by Utilities.SqlDate.
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTblName & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If
        If dtCreationDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTblName & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If
        If gudCreatedById.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTblName & ".CreatedById = '" & gudCreatedById.Replace("'", "''") & "'"
        End If
        If dtModificationDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTblName & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If
        If gudModifyById.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTblName & ".ModifyById = '" & gudModifyById.Replace("'", "''") & "'"
        End If
        If gudAccountId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTblName & ".AccountId = '" & gudAccountId.Replace("'", "''") & "'"
        End If
        If strStatus.Length > 0 Then
            ' Status and account filters match by name, as a substring, through subqueries on
            ' tblStatus and tblAccount rather than by identifier.
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTblName & ".StatusId in (Select StatusId from tblStatus where Name like '%" & strStatus.Replace("'", "''") & "%')"
        End If
        If strAccount.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTblName & ".AccountId in (Select AccountId from tblAccount where Name like '%" & strAccount.Replace("'", "''") & "%')"
        End If
        If bWithOutDelete = True Then
            ' On by default, this excludes rows whose StatusId equals this one fixed identifier.
            ' Pass False to include them.
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTblName & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If

        ' Worked case: strName "Sick" with the default bWithOutDelete on table T gives " SELECT *
        ' FROM T where  T.Name like '%Sick%' and  T.StatusId  <> " followed by the fixed
        ' identifier. With no active condition, the where keyword is left out.
        strSQL += IIf(strWhere = "", "", " where") & strWhere
        ' Rows with the newest CreationDate come first.
        strSQL += " ORDER BY " & strTblName & ".CreationDate  DESC"

        ' Only Tables(0) is read from the DataSet that GetDataSet returns.
        GetHolidayTypeDataTable = GetDataSet(strSQL).Tables(0)
    End Function

    ''' <summary>
    ''' Applies the same filters and default status exclusion as GetHolidayTypeDataTable. It always
    ''' selects every column with no joins and returns the ArrayList produced by the inherited
    ''' Search.
    ''' </summary>
    Public Function GetHolidayTypes(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudHolidayTypeId As String = "", Optional ByVal strName As String = "", Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As Date = #1/1/1900#, Optional ByVal dtCreationDate As Date = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As Date = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "") As ArrayList
        Dim strSQL As String = " SELECT * FROM " & objBaseRecordObject.GetTableName
        Dim strTblName As String = objBaseRecordObject.GetTableName
        Dim strWhere As String = ""
        If gudHolidayTypeId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTblName & ".HolidayTypeId = '" & gudHolidayTypeId.Replace("'", "''") & "'"
        End If
        If strName.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTblName & ".Name like '%" & strName.Replace("'", "''") & "%'"
        End If
        If gudStatusId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTblName & ".StatusId = '" & gudStatusId.Replace("'", "''") & "'"
        End If
        If dtStatusChangeDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTblName & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If
        If dtCreationDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTblName & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If
        If gudCreatedById.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTblName & ".CreatedById = '" & gudCreatedById.Replace("'", "''") & "'"
        End If
        If dtModificationDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTblName & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If
        If gudModifyById.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTblName & ".ModifyById = '" & gudModifyById.Replace("'", "''") & "'"
        End If
        If gudAccountId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTblName & ".AccountId = '" & gudAccountId.Replace("'", "''") & "'"
        End If
        If strStatus.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTblName & ".StatusId in (Select StatusId from tblStatus where Name like '%" & strStatus.Replace("'", "''") & "%')"
        End If
        If strAccount.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTblName & ".AccountId in (Select AccountId from tblAccount where Name like '%" & strAccount.Replace("'", "''") & "%')"
        End If

        If bWithOutDelete = True Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTblName & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If
        strSQL += IIf(strWhere = "", "", " where") & strWhere
        strSQL += " ORDER BY " & strTblName & ".CreationDate  DESC"
        Return Search(strSQL)
    End Function

#End Region

End Class
