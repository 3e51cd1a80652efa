''' <summary>
''' Builds and runs SELECT queries over the task setup table, returning either a DataTable or the
''' result of the inherited Search. Both query methods take the same optional filters: each supplied
''' Id, flag, date or name adds one condition joined with and, so an all-default call adds only the
''' status exclusion. Empty strings, False flags and the 1 Jan 1900 date mean no filter, which is
''' why those values cannot themselves be searched for. Name filters match through subqueries on the
''' SortTaskBy, Status and Account tables, and results come newest CreationDate first.
''' GetTaskSetupDataTable also lets the caller choose columns and append join clauses.
''' </summary>
Public Class TaskSetups
    Inherits BaseTable

    ''' <summary>
    ''' Hands the base a new TaskSetup record; the query methods take the table name from the base's
    ''' record object.
    ''' </summary>
    Public Sub New()
        MyBase.New(New TaskSetup)
    End Sub

#Region "Class Functions"
    ''' <summary>
    ''' Returns the first table of the data set for the built query, so rows come back as raw
    ''' columns rather than record objects.
    ''' </summary>
    Function GetTaskSetupDataTable( _
            Optional ByVal bWithOutDelete As Boolean = True, _
            Optional ByVal gudTaskSetupId As String = "", _
            Optional ByVal bShowProjectNameInTask As Boolean = Nothing, _
            Optional ByVal bShowClientNameInTask As Boolean = Nothing, _
            Optional ByVal gudSortTaskById As String = "", _
            Optional ByVal gudStatusId As String = "", _
            Optional ByVal dtStatusChangeDate As Date = #1/1/1900#, _
            Optional ByVal dtCreationDate As Date = #1/1/1900#, _
            Optional ByVal gudCreatedById As String = "", _
            Optional ByVal dtModificationDate As Date = #1/1/1900#, _
            Optional ByVal gudModifyById As String = "", _
            Optional ByVal gudAccountId As String = "", _
            Optional ByVal strSortTaskBy As String = "", _
            Optional ByVal strStatus As String = "", _
            Optional ByVal strAccount As String = "", _
            Optional ByVal strfield() As String = Nothing, _
            Optional ByVal strJoin() As String = Nothing _
            ) As DataTable
        Dim tbTaskSetups As New DataTable
        Dim strSQL = " SELECT "
        Dim strTableName = objBaseRecordObject.GetTableName
        Dim strFilter = ""

        'Select field only
        Dim t As Integer = 0
        ' With no field list every column is selected. Otherwise fields are joined with commas and
        ' FROM follows the last one, found by counting: with fields A and B the text becomes
        ' SELECT A, B FROM and the table name. An empty array adds neither fields nor FROM, so
        ' callers must give at least one field.
        If strfield Is Nothing Then
            strSQL &= " * FROM " & objBaseRecordObject.GetTableName
        Else
            For Each s As String In strfield
                If t = strfield.Count - 1 Then strSQL &= s & " FROM " & objBaseRecordObject.GetTableName Else strSQL &= s & ", "
                t += 1
            Next
        End If


        'join
        If strJoin IsNot Nothing Then
            ' Each join string is appended as given after the FROM clause and before any where, so
            ' it must carry its own JOIN keyword and ON condition.
            For Each s As String In strJoin
                strSQL &= " " & s
            Next
        End If

        ' Each Id filter doubles single quotes before wrapping the value in quotes, and only
        ' non-empty strings add a condition. The first condition gets no and before it because
        ' strFilter is still empty.
        If gudTaskSetupId.Length > 0 Then
            strFilter += IIf(strFilter = "", "", " and ") & _
                  " " & strTableName & ".TaskSetupId = '" & gudTaskSetupId.Replace("'", "''") & "'"
        End If
        ' Only True adds a condition, written as the Boolean's text, True; a False argument is the
        ' same as leaving the filter out.
        If bShowProjectNameInTask = True Then
            strFilter += IIf(strFilter = "", "", " and ") & _
                  " " & strTableName & ".ShowProjectNameInTask = " & bShowProjectNameInTask & ""
        End If
        If bShowClientNameInTask = True Then
            strFilter += IIf(strFilter = "", "", " and ") & _
                  " " & strTableName & ".ShowClientNameInTask = " & bShowClientNameInTask & ""
        End If
        If gudSortTaskById.Length > 0 Then
            strFilter += IIf(strFilter = "", "", " and ") & _
                  " " & strTableName & ".SortTaskById = '" & gudSortTaskById.Replace("'", "''") & "'"
        End If
        If gudStatusId.Length > 0 Then
            strFilter += IIf(strFilter = "", "", " and ") & _
                  " " & strTableName & ".StatusId = '" & gudStatusId.Replace("'", "''") & "'"
        End If
        ' Dates compare for equality with the value formatted by Utilities.SqlDate; passing
        ' exactly 1 Jan 1900 is read as no date.
        If dtStatusChangeDate <> #1/1/1900# Then
            strFilter += IIf(strFilter = "", "", " and ") & _
                  " " & strTableName & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If
        If dtCreationDate <> #1/1/1900# Then
            strFilter += IIf(strFilter = "", "", " and ") & _
                  " " & strTableName & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If
        If gudCreatedById.Length > 0 Then
            strFilter += IIf(strFilter = "", "", " and ") & _
                  " " & strTableName & ".CreatedById = '" & gudCreatedById.Replace("'", "''") & "'"
        End If
        If dtModificationDate <> #1/1/1900# Then
            strFilter += IIf(strFilter = "", "", " and ") & _
                  " " & strTableName & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If
        If gudModifyById.Length > 0 Then
            strFilter += IIf(strFilter = "", "", " and ") & _
                  " " & strTableName & ".ModifyById = '" & gudModifyById.Replace("'", "''") & "'"
        End If
        If gudAccountId.Length > 0 Then
            strFilter += IIf(strFilter = "", "", " and ") & _
                  " " & strTableName & ".AccountId = '" & gudAccountId.Replace("'", "''") & "'"
        End If

        ' Name filters keep rows whose Id is among those of the related table whose Name contains
        ' the text anywhere. For example, strStatus Open matches any status name with Open inside
        ' it.
        If strSortTaskBy.Length > 0 Then
            strFilter += IIf(strFilter = "", "", " and ") & _
                  " " & strTableName & ".SortTaskById in " & _
                  "(Select SortTaskById from tblSortTaskBy where " & "Name like '%" & strSortTaskBy.Replace("'", "''") & "%')"
        End If
        If strStatus.Length > 0 Then
            strFilter += IIf(strFilter = "", "", " and ") & _
                  " " & strTableName & ".StatusId in " & _
                  "(Select StatusId from tblStatus where " & "Name like '%" & strStatus.Replace("'", "''") & "%')"
        End If
        If strAccount.Length > 0 Then
            strFilter += IIf(strFilter = "", "", " and ") & _
                  " " & strTableName & ".AccountId in " & _
                  "(Select AccountId from tblAccount where " & "Name like '%" & strAccount.Replace("'", "''") & "%')"
        End If


        ' By default, rows whose StatusId equals this fixed Guid are left out; pass bWithOutDelete
        ' False to include them. The and is appended separately so the clause still joins cleanly
        ' after other filters.
        If bWithOutDelete = True Then
            strFilter += IIf(strFilter = "", "", " and ")
            strFilter += " " & strTableName & ".StatusId  <> '" & "30c0ecbb-ef4c-405f-96c1-e18f5be92439" & "'"
        End If

        ' strFilter already starts with a space. With table name T, gudStatusId x and the default
        ' exclusion, the tail reads where T.StatusId = 'x' and  T.StatusId <> followed by the
        ' fixed Guid.
        strSQL = strSQL + IIf(strFilter = "", "", " where") + strFilter
        ' Sorting is fixed: newest CreationDate first, whatever columns or joins were given.
        strSQL += " ORDER BY " & strTableName & ".CreationDate  DESC"

        tbTaskSetups = GetDataSet(strSQL).Tables(0)
        Return tbTaskSetups
    End Function

    ''' <summary>
    ''' Same filters and defaults as GetTaskSetupDataTable, without column or join choice; always
    ''' selects every column of the table.
    ''' </summary>
    Function GetTaskSetups( _
            Optional ByVal bWithOutDelete As Boolean = True, _
            Optional ByVal gudTaskSetupId As String = "", _
            Optional ByVal bShowProjectNameInTask As Boolean = Nothing, _
            Optional ByVal bShowClientNameInTask As Boolean = Nothing, _
            Optional ByVal gudSortTaskById As String = "", _
            Optional ByVal gudStatusId As String = "", _
            Optional ByVal dtStatusChangeDate As Date = #1/1/1900#, _
            Optional ByVal dtCreationDate As Date = #1/1/1900#, _
            Optional ByVal gudCreatedById As String = "", _
            Optional ByVal dtModificationDate As Date = #1/1/1900#, _
            Optional ByVal gudModifyById As String = "", _
            Optional ByVal gudAccountId As String = "", _
            Optional ByVal strSortTaskBy As String = "", _
            Optional ByVal strStatus As String = "", _
            Optional ByVal strAccount As String = "" _
            ) As ArrayList
        ' The filter steps below repeat those of GetTaskSetupDataTable one for one, so a change to
        ' one method's filters must be mirrored in the other to keep both returning the same rows.
        Dim strSQL = " SELECT * FROM " & objBaseRecordObject.GetTableName
        Dim strTableName = objBaseRecordObject.GetTableName
        Dim strFilter = ""
        If gudTaskSetupId.Length > 0 Then
            strFilter += IIf(strFilter = "", "", " and ") & _
                  " " & strTableName & ".TaskSetupId = '" & gudTaskSetupId.Replace("'", "''") & "'"
        End If
        If bShowProjectNameInTask = True Then
            strFilter += IIf(strFilter = "", "", " and ") & _
                  " " & strTableName & ".ShowProjectNameInTask = " & bShowProjectNameInTask & ""
        End If
        If bShowClientNameInTask = True Then
            strFilter += IIf(strFilter = "", "", " and ") & _
                  " " & strTableName & ".ShowClientNameInTask = " & bShowClientNameInTask & ""
        End If
        If gudSortTaskById.Length > 0 Then
            strFilter += IIf(strFilter = "", "", " and ") & _
                  " " & strTableName & ".SortTaskById = '" & gudSortTaskById.Replace("'", "''") & "'"
        End If
        If gudStatusId.Length > 0 Then
            strFilter += IIf(strFilter = "", "", " and ") & _
                  " " & strTableName & ".StatusId = '" & gudStatusId.Replace("'", "''") & "'"
        End If
        If dtStatusChangeDate <> #1/1/1900# Then
            strFilter += IIf(strFilter = "", "", " and ") & _
                  " " & strTableName & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If
        If dtCreationDate <> #1/1/1900# Then
            strFilter += IIf(strFilter = "", "", " and ") & _
                  " " & strTableName & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If
        If gudCreatedById.Length > 0 Then
            strFilter += IIf(strFilter = "", "", " and ") & _
                  " " & strTableName & ".CreatedById = '" & gudCreatedById.Replace("'", "''") & "'"
        End If
        If dtModificationDate <> #1/1/1900# Then
            strFilter += IIf(strFilter = "", "", " and ") & _
                  " " & strTableName & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If
        If gudModifyById.Length > 0 Then
            strFilter += IIf(strFilter = "", "", " and ") & _
                  " " & strTableName & ".ModifyById = '" & gudModifyById.Replace("'", "''") & "'"
        End If
        If gudAccountId.Length > 0 Then
            strFilter += IIf(strFilter = "", "", " and ") & _
                  " " & strTableName & ".AccountId = '" & gudAccountId.Replace("'", "''") & "'"
        End If

        If strSortTaskBy.Length > 0 Then
            strFilter += IIf(strFilter = "", "", " and ") & _
                  " " & strTableName & ".SortTaskById in " & _
                  "(Select SortTaskById from tblSortTaskBy where " & "Name like '%" & strSortTaskBy.Replace("'", "''") & "%')"
        End If
        If strStatus.Length > 0 Then
            strFilter += IIf(strFilter = "", "", " and ") & _
                  " " & strTableName & ".StatusId in " & _
                  "(Select StatusId from tblStatus where " & "Name like '%" & strStatus.Replace("'", "''") & "%')"
        End If
        If strAccount.Length > 0 Then
            strFilter += IIf(strFilter = "", "", " and ") & _
                  " " & strTableName & ".AccountId in " & _
                  "(Select AccountId from tblAccount where " & "Name like '%" & strAccount.Replace("'", "''") & "%')"
        End If


        If bWithOutDelete = True Then
            strFilter += IIf(strFilter = "", "", " and ")
            strFilter += " " & strTableName & ".StatusId  <> '" & "30c0ecbb-ef4c-405f-96c1-e18f5be92439" & "'"
        End If

        ' An empty filter is possible only when bWithOutDelete is False and nothing else is given.
        ' It leaves the query without a where clause, so every row is selected.
        strSQL = strSQL + IIf(strFilter = "", "", " where") + strFilter
        strSQL += " ORDER BY " & strTableName & ".CreationDate  DESC"

        ' The finished query goes to the inherited Search, whose result is returned unchanged.
        Return (Search(strSQL))
    End Function
#End Region


End Class
