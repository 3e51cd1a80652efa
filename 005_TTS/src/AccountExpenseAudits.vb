''' <summary>
''' Searches and deletes rows of tblAccountExpenseAudit by building SQL text and handing it to the
''' inherited Search, GetDataSet and ExecuteSQL calls. The two search functions take the same
''' optional filters, and an empty string or the 1/1/1900 date leaves a filter out. The remaining
''' filters are joined with AND: key columns must match exactly, text columns match any substring,
''' and the expense, employee and account name filters go through subqueries on their own tables.
''' One search returns an ArrayList; the other returns a DataTable and also accepts a column list
''' and join clauses. With no filter set, each search returns every row.
''' </summary>
Public Class AccountExpenseAudits
    Inherits BaseTable
    Public Sub New()
        ' Passes a blank AccountExpenseAudit to the base class; the SQL below reads its table and
        ' key names from objBaseRecordObject.
        MyBase.New(New AccountExpenseAudit())
    End Sub

    ' FUNCTION CREATED TO GET AN ARRAYLIST
    Public Function GetAccountExpenseAudits(Optional ByVal gudAccountExpenseAuditId As String = "",
                                            Optional ByVal gudAccountExpenseId As String = "",
                                            Optional ByVal dtUpdateDate As DateTime = #1/1/1900#,
                                            Optional ByVal strFieldName As String = "",
                                            Optional ByVal strOldValue As String = "",
                                            Optional ByVal strNewValue As String = "",
                                            Optional ByVal gudUpdateById As String = "",
                                            Optional ByVal gudAccountId As String = "",
                                            Optional ByVal strAccountExpense As String = "",
                                            Optional ByVal strUpdateBy As String = "",
                                            Optional ByVal strAccount As String = ""
                                            ) As ArrayList

        Dim strSQL As String = " SELECT * FROM " & objBaseRecordObject.GetTableName()
        Dim strTableName As String = objBaseRecordObject.GetTableName()
        ' Conditions are appended here, and the IIf puts " and " only before the second and later
        ' ones. For example, an expense Id plus FieldName "Total" gives "
        ' tblAccountExpenseAudit.AccountExpenseId = '…' and  tblAccountExpenseAudit.FieldName like
        ' '%Total%'".
        Dim strWHERE As String = ""

        If gudAccountExpenseAuditId.Length > 0 Then
            ' Doubling single quotes keeps the value inside its SQL literal, so O'Brien is sent as
            ' O''Brien. The Id is compared as text and is not checked to be a Guid.
            strWHERE += IIf(strWHERE = "", "", " and ") & " " & strTableName & ".AccountExpenseAuditId = '" & Replace(gudAccountExpenseAuditId, "'", "''") & "'"
        End If
        If gudAccountExpenseId.Length > 0 Then
            strWHERE += IIf(strWHERE = "", "", " and ") & " " & strTableName & ".AccountExpenseId = '" & Replace(gudAccountExpenseId, "'", "''") & "'"
        End If
        ' 1/1/1900 means no date filter, so that date itself cannot be searched for. The date is
        ' written as ISO 8601 text, which reads the same under any culture or language. It must
        ' equal the stored value exactly, time included.
        If dtUpdateDate <> #1/1/1900# Then
            strWHERE += IIf(strWHERE = "", "", " and ") & " " & strTableName & ".UpdateDate = '" & Utilities.SqlDate(dtUpdateDate) & "'"
        End If
        If strFieldName.Length > 0 Then
            ' The value is wrapped in % on both sides, so "Date" would match a FieldName of
            ' ExpenseDate. Any % or _ passed by the caller is not escaped and also acts as a
            ' wildcard.
            strWHERE += IIf(strWHERE = "", "", " and ") & " " & strTableName & ".FieldName like '%" & Replace(strFieldName, "'", "''") & "%'"
        End If
        If strOldValue.Length > 0 Then
            strWHERE += IIf(strWHERE = "", "", " and ") & " " & strTableName & ".OldValue like '%" & Replace(strOldValue, "'", "''") & "%'"
        End If
        If strNewValue.Length > 0 Then
            strWHERE += IIf(strWHERE = "", "", " and ") & " " & strTableName & ".NewValue like '%" & Replace(strNewValue, "'", "''") & "%'"
        End If
        If gudUpdateById.Length > 0 Then
            strWHERE += IIf(strWHERE = "", "", " and ") & " " & strTableName & ".UpdateById = '" & Replace(gudUpdateById, "'", "''") & "'"
        End If
        If gudAccountId.Length > 0 Then
            strWHERE += IIf(strWHERE = "", "", " and ") & " " & strTableName & ".AccountId = '" & Replace(gudAccountId, "'", "''") & "'"
        End If
        If strAccountExpense.Length > 0 Then
            ' Matches audits whose expense Id is returned by a subquery on tblAccountExpense, so
            ' every expense whose name matches contributes its audits.
            strWHERE += IIf(strWHERE = "", "", " and ") & " " & strTableName & ".AccountExpenseId in (Select AccountExpenseId from tblAccountExpense where Name like '%" & Replace(strAccountExpense, "'", "''") & "%')"
        End If
        If strUpdateBy.Length > 0 Then
            ' The text is matched against first and last name joined by one space. "Ann Lee" finds
            ' that full name, and "Ann" alone finds any employee whose first or last name contains
            ' it.
            strWHERE += IIf(strWHERE = "", "", " and ") & " " & strTableName & ".UpdateById in (Select EmployeeId from tblEmployee where FirstName + ' ' + LastName like '%" & Replace(strUpdateBy, "'", "''") & "%')"
        End If
        If strAccount.Length > 0 Then
            strWHERE += IIf(strWHERE = "", "", " and ") & " " & strTableName & ".AccountId in (Select AccountId from tblAccount where Name like '%" & Replace(strAccount, "'", "''") & "%')"
        End If

        ' Each condition already begins with a space, so " where" needs none after it; with no
        ' conditions the SELECT runs unfiltered.
        strSQL += IIf(strWHERE = "", "", " where") & strWHERE

        Return Search(strSQL)

    End Function

    ' FUNCTION CREATED TO GET A DATATABLE
    Public Function GetAccountExpenseAuditDataTable(Optional ByVal gudAccountExpenseAuditId As String = "",
                                                Optional ByVal gudAccountExpenseId As String = "",
                                                Optional ByVal dtUpdateDate As DateTime = #1/1/1900#,
                                                Optional ByVal strFieldName As String = "",
                                                Optional ByVal strOldValue As String = "",
                                                Optional ByVal strNewValue As String = "",
                                                Optional ByVal gudUpdateById As String = "",
                                                Optional ByVal gudAccountId As String = "",
                                                Optional ByVal strAccountExpense As String = "",
                                                Optional ByVal strUpdateBy As String = "",
                                                Optional ByVal strAccount As String = "",
                                                Optional ByVal strfield() As String = Nothing,
                                                Optional ByVal strJoin() As String = Nothing
                                                ) As DataTable
        Dim dt As DataTable
        Dim strWHERE As String = ""
        Dim strSQL As String = " SELECT "
        Dim strTableName = objBaseRecordObject.GetTableName()
        Dim fieldName As String
        Dim i As Integer = 0

        ' Nothing selects every column.
        If strfield Is Nothing Then
            strSQL += " * FROM " & objBaseRecordObject.GetTableName()
        Else
            ' i counts the fields so that the last one gets " FROM table" instead of a comma. For
            ' example, {"FieldName", "NewValue"} gives " SELECT FieldName, NewValue FROM
            ' tblAccountExpenseAudit". An empty array that is not Nothing adds neither a field nor
            ' FROM, so callers must pass at least one field.
            For Each fieldName In strfield
                If i = strfield.Count - 1 Then
                    strSQL += fieldName & " FROM " & objBaseRecordObject.GetTableName()
                Else
                    strSQL += fieldName & ", "
                End If
                i = i + 1
            Next
        End If

        ' Join clauses are appended as written, each after a space, between FROM and WHERE. The
        ' filters below prefix each column with the table name, so they stay unambiguous when a
        ' joined table also has a column such as AccountId.
        If strJoin IsNot Nothing Then
            Dim field As String
            For Each field In strJoin
                strSQL += " " & field
            Next
        End If

        ' This filter block repeats the one in GetAccountExpenseAudits; a change to one must be
        ' made in the other for the two searches to agree.
        If gudAccountExpenseAuditId.Length > 0 Then
            strWHERE += IIf(strWHERE = "", "", " and ") & " " & strTableName & ".AccountExpenseAuditId = '" & Replace(gudAccountExpenseAuditId, "'", "''") & "'"
        End If
        If gudAccountExpenseId.Length > 0 Then
            strWHERE += IIf(strWHERE = "", "", " and ") & " " & strTableName & ".AccountExpenseId = '" & Replace(gudAccountExpenseId, "'", "''") & "'"
        End If
        If dtUpdateDate <> #1/1/1900# Then
            strWHERE += IIf(strWHERE = "", "", " and ") & " " & strTableName & ".UpdateDate = '" & Utilities.SqlDate(dtUpdateDate) & "'"
        End If
        If strFieldName.Length > 0 Then
            strWHERE += IIf(strWHERE = "", "", " and ") & " " & strTableName & ".FieldName like '%" & Replace(strFieldName, "'", "''") & "%'"
        End If
        If strOldValue.Length > 0 Then
            strWHERE += IIf(strWHERE = "", "", " and ") & " " & strTableName & ".OldValue like '%" & Replace(strOldValue, "'", "''") & "%'"
        End If
        If strNewValue.Length > 0 Then
            strWHERE += IIf(strWHERE = "", "", " and ") & " " & strTableName & ".NewValue like '%" & Replace(strNewValue, "'", "''") & "%'"
        End If
        If gudUpdateById.Length > 0 Then
            strWHERE += IIf(strWHERE = "", "", " and ") & " " & strTableName & ".UpdateById = '" & Replace(gudUpdateById, "'", "''") & "'"
        End If
        If gudAccountId.Length > 0 Then
            strWHERE += IIf(strWHERE = "", "", " and ") & " " & strTableName & ".AccountId = '" & Replace(gudAccountId, "'", "''") & "'"
        End If
        If strAccountExpense.Length > 0 Then
            strWHERE += IIf(strWHERE = "", "", " and ") & " " & strTableName & ".AccountExpenseId in (Select AccountExpenseId from tblAccountExpense where Name like '%" & Replace(strAccountExpense, "'", "''") & "%')"
        End If
        If strUpdateBy.Length > 0 Then
            strWHERE += IIf(strWHERE = "", "", " and ") & " " & strTableName & ".UpdateById in (Select EmployeeId from tblEmployee where FirstName + ' ' + LastName like '%" & Replace(strUpdateBy, "'", "''") & "%')"
        End If
        If strAccount.Length > 0 Then
            strWHERE += IIf(strWHERE = "", "", " and ") & " " & strTableName & ".AccountId in (Select AccountId from tblAccount where Name like '%" & Replace(strAccount, "'", "''") & "%')"
        End If
        strSQL += IIf(strWHERE = "", "", " where") & strWHERE

        ' Only the first table of the returned DataSet is used.
        dt = GetDataSet(strSQL).Tables(0)
        Return dt
    End Function

    ' DeleteAccountExpenseAudit function deletes a register from the table tblAccountExpenseAudit by intAccountExpenseAuditId
    Public Function DeleteAccountExpenseAudit(ByVal intAccountExpenseAuditId As String) As Boolean

        ' Removes the rows whose key column equals the given Id text, with quotes doubled the same
        ' way as in the search filters.
        Dim strSQL As String = " Delete from " & objBaseRecordObject.GetTableName() & " where " & objBaseRecordObject.GetPrimaryFieldName() & " = '" & Replace(intAccountExpenseAuditId, "'", "''") & "'"
        ' Returns whatever ExecuteSQL reports for the statement.
        Return ExecuteSQL(strSQL)

    End Function

End Class
