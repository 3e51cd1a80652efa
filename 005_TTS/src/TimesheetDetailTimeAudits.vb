Imports TTSL
Imports Encryption
Imports System.Data.SqlClient
Imports System.Math

Public Class TimesheetDetailTimeAudits

    Inherits BaseTable
    Public Sub New()
        ' The base class is given a new TimesheetDetailTimeAudit record, and every query below
        ' takes its table name and primary field name from objBaseRecordObject.
        MyBase.New(New TimesheetDetailTimeAudit)
    End Sub

    ''' <summary>
    ''' Populates a DataTable from the TimesheetDetailTimeAudit table
    ''' </summary>
    ''' <returns>DataTable</returns>
    ''' <remarks></remarks>
    Public Function GetTimesheetDetailTimeAuditDataTable(Optional ByVal gudTimesheetDetailTimeAuditId As String = "", _
                                Optional ByVal gudTimesheetDetailTimeId As String = "", _
                                Optional ByVal dtUpdateDate As DateTime = #1/1/1900#, _
                                Optional ByVal dtTimesheetDate As Date = #1/1/1900#, _
                                Optional ByVal dcTimeHours As Decimal = 0, _
                                Optional ByVal strFieldName As String = "", _
                                Optional ByVal strOldValue As String = "", _
                                Optional ByVal strNewValue As String = "", _
                                Optional ByVal gudUpdateById As String = "", _
                                Optional ByVal gudAccountId As String = "", _
                                Optional ByVal strfield() As String = Nothing, _
                                Optional ByVal strJoin() As String = Nothing _
                                ) As System.Data.DataTable

        Dim strSQL As String = " SELECT "
        Dim strTableName As String = objBaseRecordObject.GetTableName
        ' Stays empty until a filter applies; the WHERE keyword is added only if at least one
        ' condition was collected.
        Dim strWhere As String = ""
        Dim iCount As Integer

        ' With no field list, every column is selected; otherwise the given names are joined with
        ' commas and FROM follows the last one.
        If strfield Is Nothing Then
            strSQL = strSQL & " * FROM " & objBaseRecordObject.GetTableName
        Else
            iCount = 0
            For Each strfld As String In strfield
                ' The last element closes the list. For example, {"A", "B"} gives " SELECT A, B
                ' FROM " plus the table name. An empty array never enters the loop, so no FROM
                ' clause is added.
                If iCount = strfield.Count - 1 Then
                    strSQL = strSQL & strfld & " FROM " & objBaseRecordObject.GetTableName

                Else
                    strSQL = strSQL & strfld & ", "
                End If
                iCount = iCount + 1

            Next
        End If

        ' Each join fragment is appended as given, after FROM and before WHERE, with one space in
        ' front. The caller supplies the complete JOIN ... ON text, and it is not escaped.
        If Not strJoin Is Nothing Then
            For Each strElement As String In strJoin
                strSQL = strSQL & " " & strElement
            Next
        End If

        ' Each filter below follows one pattern: an empty string or default value skips it, and
        ' IIf puts " and " in front only once strWhere already holds a condition. Columns are
        ' prefixed with the table name so they stay unambiguous when strJoin brings in other
        ' tables. Single quotes are doubled so the value stays inside its SQL string literal.
        If gudTimesheetDetailTimeAuditId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & _
                    strTableName & ".TimesheetDetailTimeAuditId = '" & gudTimesheetDetailTimeAuditId.Replace("'", "''") & "'"
        End If

        If gudTimesheetDetailTimeId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & _
                    strTableName & ".TimesheetDetailTimeId = '" & gudTimesheetDetailTimeId.Replace("'", "''") & "'"
        End If

        ' The default #1/1/1900# means "no filter", so audits dated exactly on that day cannot be
        ' selected by date. The match is exact equality on the text that Utilities.SqlDate
        ' produces.
        If dtUpdateDate <> #1/1/1900# Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & _
                    strTableName & ".UpdateDate = '" & Utilities.SqlDate(dtUpdateDate) & "'"
        End If

        If dtTimesheetDate <> #1/1/1900# Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & _
                    strTableName & ".TimesheetDate = '" & Utilities.SqlDate(dtTimesheetDate) & "'"
        End If

        ' Only positive hours add a condition, so rows with zero or negative TimeHours cannot be
        ' filtered this way. The number goes in without quotes.
        If dcTimeHours > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & _
                    strTableName & ".TimeHours = " & Utilities.SqlNumber(dcTimeHours) & ""
        End If

        ' This is a substring match. The value is wrapped in % wildcards, and only quotes are
        ' escaped, so any % or _ typed by the caller also acts as a LIKE wildcard.
        If strFieldName.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & _
                    strTableName & ".FieldName like '%" & strFieldName.Replace("'", "''") & "%'"
        End If

        If strOldValue.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & _
                    strTableName & ".OldValue like '%" & strOldValue.Replace("'", "''") & "%'"
        End If

        If strNewValue.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & _
                    strTableName & ".NewValue like '%" & strNewValue.Replace("'", "''") & "%'"
        End If

        If gudUpdateById.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & _
                    strTableName & ".UpdateById = '" & gudUpdateById.Replace("'", "''") & "'"
        End If

        If gudAccountId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & _
                    strTableName & ".AccountId = '" & gudAccountId.Replace("'", "''") & "'"
        End If

        ' Conditions start with a space, so with two filters the text becomes " where
        ' T.TimesheetDetailTimeId = 'x' and  T.AccountId = 'y'". With no filters the statement
        ' ends at the table name or the last join.
        strSQL = strSQL & IIf(strWhere = "", "", " where") & strWhere
        Dim dt As System.Data.DataTable
        ' Only the first table of the returned DataSet is used.
        dt = GetDataSet(strSQL).Tables(0)

        Return dt
    End Function

    ''' <summary>
    ''' Polulates an arraylist of TimesheetDetailTimeAudit  objects for the TimesheetDetailTimeAudits  table
    ''' </summary>
    ''' <returns>ArrayList of TimesheetDetailTimeAudits objects</returns>
    ''' <remarks></remarks>
    Public Function GetTimesheetDetailTimeAudits(Optional ByVal gudTimesheetDetailTimeAuditId As String = "", _
                               Optional ByVal gudTimesheetDetailTimeId As String = "", _
                               Optional ByVal dtUpdateDate As DateTime = #1/1/1900#, _
                               Optional ByVal dtTimesheetDate As Date = #1/1/1900#, _
                               Optional ByVal dcTimeHours As Decimal = 0, _
                               Optional ByVal strFieldName As String = "", _
                               Optional ByVal strOldValue As String = "", _
                               Optional ByVal strNewValue As String = "", _
                               Optional ByVal gudUpdateById As String = "", _
                               Optional ByVal gudAccountId As String = "" _
                               ) As System.Collections.ArrayList

        ' Unlike the DataTable version, this one always selects every column and takes no join
        ' list. It applies the same filters and the same default values, so both methods select
        ' the same rows for the same arguments.
        Dim strSQL As String = " SELECT * FROM " & objBaseRecordObject.GetTableName
        Dim strTableName As String = objBaseRecordObject.GetTableName
        Dim strWhere As String = ""

        If gudTimesheetDetailTimeAuditId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & _
                    strTableName & ".TimesheetDetailTimeAuditId = '" & gudTimesheetDetailTimeAuditId.Replace("'", "''") & "'"
        End If

        If gudTimesheetDetailTimeId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & _
                    strTableName & ".TimesheetDetailTimeId = '" & gudTimesheetDetailTimeId.Replace("'", "''") & "'"
        End If

        If dtUpdateDate <> #1/1/1900# Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & _
                    strTableName & ".UpdateDate = '" & Utilities.SqlDate(dtUpdateDate) & "'"
        End If

        If dtTimesheetDate <> #1/1/1900# Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & _
                    strTableName & ".TimesheetDate = '" & Utilities.SqlDate(dtTimesheetDate) & "'"
        End If

        If dcTimeHours > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & _
                    strTableName & ".TimeHours = " & Utilities.SqlNumber(dcTimeHours) & ""
        End If

        If strFieldName.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & _
                    strTableName & ".FieldName like '%" & strFieldName.Replace("'", "''") & "%'"
        End If

        If strOldValue.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & _
                    strTableName & ".OldValue like '%" & strOldValue.Replace("'", "''") & "%'"
        End If

        If strNewValue.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & _
                    strTableName & ".NewValue like '%" & strNewValue.Replace("'", "''") & "%'"
        End If

        If gudUpdateById.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & _
                    strTableName & ".UpdateById = '" & gudUpdateById.Replace("'", "''") & "'"
        End If

        If gudAccountId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & _
                    strTableName & ".AccountId = '" & gudAccountId.Replace("'", "''") & "'"
        End If

        strSQL = strSQL & IIf(strWhere = "", "", " where") & strWhere

        ' The finished statement goes to the base Search method, and its result is returned as the
        ' ArrayList the signature declares.
        Return Me.Search(strSQL)
    End Function

    ''' <summary>   
    ''' Deletes a row from the TimesheetDetailTimeAudit table by its primary key
    ''' </summary>
    ''' <returns>Boolean</returns>
    ''' <remarks></remarks>
    Public Function DeleteTimesheetDetailAudit(ByVal intTimesheetDetailAuditId As String) As Boolean

        ' The row is matched on the record's primary field name, not on a hard-coded column.
        ' If(...) turns Nothing into an empty string so Replace can be called, and the statement
        ' then matches rows whose key equals ''. The key is treated as a string literal even
        ' though the parameter name suggests an integer.
        Dim strSQL As String = " Delete from " & _
                                objBaseRecordObject.GetTableName & _
                                " where " & _
                               objBaseRecordObject.GetPrimaryFieldName & " = '" & If(intTimesheetDetailAuditId, "").Replace("'", "''") & "'"

        ' The result of ExecuteSQL is returned as is.
        Return ExecuteSQL(strSQL)
    End Function
End Class
