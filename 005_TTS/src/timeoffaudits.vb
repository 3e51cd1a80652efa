Imports TTS
Namespace Global.TTS
	''' <summary>
	''' Collection-level access to the time-off audit table. The search methods build SQL text from
	''' optional filters and hand it to the base class to run.
	''' </summary>
	Public Class TimeOffAudits
		Inherits BaseTable
		
		Public Sub New ()
				' Gives the base a new TimeOffAudit record object; the table name and primary key
				' field used below are read from objBaseRecordObject.
				MyBase.New(New TimeOffAudit)
		End Sub
		
        ''' <summary>
        ''' Returns matching audit rows as a DataTable. Every filter is optional: an empty string or
        ''' the 1/1/1900 date leaves that filter out, and the filters that are set are ANDed
        ''' together. strfield picks the columns and strJoin adds join clauses; GetTimeOffAudits
        ''' below offers neither.
        ''' </summary>
        Public Function GetTimeOffAuditDataTable(Optional ByVal gudTimeOffAuditId As String = "", _
									Optional ByVal gudTimeOffId As String = "", _
									Optional ByVal dtUpdateDate As DateTime = #1/1/1900#, _
									Optional ByVal strFieldName As string = "", _
									 Optional ByVal strOldValue As string = "", _
									 Optional ByVal strNewValue As string = "", _
									 Optional ByVal gudUpdateById As String = "", _
                  Optional ByVal gudAccountId As String = "" , _
                          Optional ByVal strTimeOff As string = "", _
                          Optional ByVal strUpdateBy As string = "", _
                          Optional ByVal strAccount As string = "", _
                          Optional strfield As String() = Nothing _
                          , Optional strJoin As String() = Nothing _
                      ) As DataTable
            Dim strSQL As String = " SELECT "
            Dim strTableName As String = objBaseRecordObject.GetTableName()
            Dim strWhere As String = ""
            ' With no field list every column is selected. Otherwise the names are joined with ",
            ' " and FROM follows the last one, so {"A","B"} gives " SELECT A, B FROM " plus the
            ' table name.
            if strfield is Nothing then
                strSQL = strSQL & " * FROM " & objBaseRecordObject.GetTableName()
            Else
                Dim intloop As Integer = 0
                For Each strField1 As String In strfield
                    If intloop = strfield.Count - 1 Then
                        strSQL = strSQL & strField1 + " FROM " & objBaseRecordObject.GetTableName()
                    Else
                        strSQL = strSQL & strField1 + ", "
                    End If
                    intloop = intloop + 1
                Next
            End If

            ' Join clauses are appended as given, after the table name and before any WHERE. Each
            ' entry must therefore be a complete clause, such as an inner join with its on
            ' condition.
            If Not strJoin Is Nothing Then
                For Each strJoin1 As String In strJoin
                    strSQL = strSQL & " " & strJoin1
                Next
            End If

            ' Each condition starts with a space and is qualified with the table name, so columns
            ' stay unambiguous when strJoin brings in other tables. Single quotes in the value are
            ' doubled so the value stays inside its quoted literal.
            If gudTimeOffAuditId.Length > 0 Then
				strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".TimeOffAuditId = '" + Replace(gudTimeOffAuditId, "'", "''") + "'"
			End If
			
			If gudTimeOffId.Length > 0 Then
				strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".TimeOffId = '" + Replace(gudTimeOffId, "'", "''") + "'"
			End If
			
			' 1/1/1900 is the "no date" value and matches the parameter default. Any other date
			' must equal UpdateDate exactly.
			If dtUpdateDate <> #1/1/1900# Then
				strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".UpdateDate = '" + Cstr(dtUpdateDate) + "'"
			End If
			
			' Text columns match anywhere in the stored value, so "Hour" finds a FieldName of
			' "Hours".
			If strFieldName.Length > 0 Then
				strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".FieldName like '%" + Replace(strFieldName, "'", "''") + "%'"
			End If
			
			If strOldValue.Length > 0 Then
				strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".OldValue like '%" + Replace(strOldValue, "'", "''") + "%'"
			End If
			
			If strNewValue.Length > 0 Then
				strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".NewValue like '%" + Replace(strNewValue, "'", "''") + "%'"
			End If
			
			If gudUpdateById.Length > 0 Then
				strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".UpdateById = '" + Replace(gudUpdateById, "'", "''") + "'"
            End If
            If gudAccountId.Length > 0 Then
                strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".AccountId = '" + Replace(gudAccountId, "'", "''") + "'"
            End If
            ' Filters by name through a subquery rather than by id. strUpdateBy is compared with
            ' first name, a space and last name, so "Ann S" matches an employee named Ann Smith.
            If strTimeOff.Length > 0 Then
                strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".TimeOffId in (Select TimeOffId from tblTimeOff where Name like '%" + Replace(strTimeOff, "'", "''") + "%')"
            End If
            If strUpdateBy.Length > 0 Then
                strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".UpdateById in (Select EmployeeId from tblEmployee where FirstName + ' ' + LastName like '%" + Replace(strUpdateBy, "'", "''") + "%')"
            End If
            If strAccount.Length > 0 Then
                strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".AccountId in (Select AccountId from tblAccount where Name like '%" + Replace(strAccount, "'", "''") + "%')"
            End If
            ' " where" is added only when at least one filter was set. Because each condition
            ' begins with a space, a lone gudTimeOffId of "abc" ends the text as " where
            ' <table>.TimeOffId = 'abc'".
            strSQL = strSQL + IIf(strWhere = "", "", " where") + strWhere
			
            ' Only the first table of the returned DataSet is used.
            Dim objDataTable As DataTable = GetDataSet(strSQL).Tables(0)
			Return objDataTable
			
		End Function
		
		''' <summary>
		''' Applies the same filters as GetTimeOffAuditDataTable, but always selects every column
		''' with no joins and returns record objects instead of rows. A filter changed in one method
		''' must be changed in the other to keep them in step.
		''' </summary>
		Public Function GetTimeOffAudits(Optional ByVal gudTimeOffAuditId As String = "", _
									Optional ByVal gudTimeOffId As String = "", _
									Optional ByVal dtUpdateDate As DateTime = #1/1/1900#, _
									Optional ByVal strFieldName As string = "", _
									 Optional ByVal strOldValue As string = "", _
									 Optional ByVal strNewValue As string = "", _
									 Optional ByVal gudUpdateById As String = "", _
                 Optional ByVal gudAccountId As String = "", _
                 Optional ByVal strTimeOff As String = "", _
                 Optional ByVal strUpdateBy As String = "", _
                 Optional ByVal strAccount As String = "" _
                                      ) As ArrayList
            Dim strSQL As String = " SELECT * FROM " & objBaseRecordObject.GetTableName()
			Dim strTableName As String = objBaseRecordObject.GetTableName()
			Dim strWhere As String = ""
			
			If gudTimeOffAuditId.Length > 0 Then
				strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".TimeOffAuditId = '" + Replace(gudTimeOffAuditId, "'", "''") + "'"
			End If
			
			If gudTimeOffId.Length > 0 Then
				strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".TimeOffId = '" + Replace(gudTimeOffId, "'", "''") + "'"
			End If
			
			If dtUpdateDate <> #1/1/1900# Then
				strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".UpdateDate = '" + Cstr(dtUpdateDate) + "'"
			End If
			
			If strFieldName.Length > 0 Then
				strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".FieldName like '%" + Replace(strFieldName, "'", "''") + "%'"
			End If
			
			If strOldValue.Length > 0 Then
				strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".OldValue like '%" + Replace(strOldValue, "'", "''") + "%'"
			End If
			
			If strNewValue.Length > 0 Then
				strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".NewValue like '%" + Replace(strNewValue, "'", "''") + "%'"
			End If
			
			If gudUpdateById.Length > 0 Then
				strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".UpdateById = '" + Replace(gudUpdateById, "'", "''") + "'"
            End If
            If gudAccountId.Length > 0 Then
                strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".AccountId = '" + Replace(gudAccountId, "'", "''") + "'"
            End If
            If strTimeOff.Length > 0 Then
                strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".TimeOffId in (Select TimeOffId from tblTimeOff where Name like '%" + Replace(strTimeOff, "'", "''") + "%')"
            End If
            If strUpdateBy.Length > 0 Then
                strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".UpdateById in (Select EmployeeId from tblEmployee where FirstName + ' ' + LastName like '%" + Replace(strUpdateBy, "'", "''") + "%')"
            End If
            If strAccount.Length > 0 Then
                strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".AccountId in (Select AccountId from tblAccount where Name like '%" + Replace(strAccount, "'", "''") + "%')"
            End If

            ' As above, " where" appears only when strWhere is not empty, so with no arguments
            ' every audit row is returned.
            strSQL = strSQL + IIf(strWhere = "", "", " where") + strWhere
			
			' Search receives the finished SQL text and turns the result into the ArrayList
			' returned here.
			Return Me.Search(strSQL)
			
		End Function
		
		
		''' <summary>
		''' Deletes the row whose primary key column equals the given id text, with single quotes
		''' doubled as in the searches.
		''' </summary>
		Public Function DeleteTimeOffAudit(ByVal intTimeOffAuditId As String) As Boolean
			Dim strSQL As String
			strSQL = " Delete from " & objBaseRecordObject.GetTableName() & " where " & objBaseRecordObject.GetPrimaryFieldName() & " = '" & Replace(intTimeOffAuditId, "'", "''") & "'"
			' The Boolean is whatever ExecuteSQL reports for the statement.
			Return ExecuteSQL(strSQL)
        End Function
		
	End Class
End Namespace
