''' <summary>
''' Builds and runs filtered SELECT statements over the table of the TimeOffType record given to the
''' base class, returning matches either as an ArrayList from Search or as the first DataTable from
''' GetDataSet. An optional argument left at its sentinel value (empty string, or #1/1/1900# for
''' dates) adds no condition. Every other argument appends one clause, joined with "and", in a fixed
''' order. Text values have single quotes doubled before they go into quoted literals, and the name,
''' status-name and account-name filters use LIKE with wildcards on both sides. By default both
''' methods also exclude one fixed StatusId, and both sort rows by CreationDate, newest first.
''' </summary>
Public Class TimeOffTypes
    Inherits BaseTable

    'constructors
    Public Sub New()
        ' The TimeOffType passed here is the record prototype for the base table; both query
        ' methods read the table name through objBaseRecordObject.GetTableName.
        MyBase.New(New TimeOffType)
    End Sub
    ''' <summary>
    ''' A string filter is active when non-empty and a date filter when it differs from #1/1/1900#,
    ''' so those exact values can never be searched for. strIsRequestRequired is taken as text so
    ''' that callers may pass a number, true/false or other text; FormatRequestRequired decides how
    ''' it is written into the SQL.
    ''' </summary>
    Public Function GetTimeOffTypes(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudTimeOffTypeId As String = "", Optional ByVal strName As String = "", Optional ByVal strIsRequestRequired As String = "", Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As Date = #1/1/1900#, Optional ByVal dtCreationDate As Date = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As Date = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "") As ArrayList
        Dim strSQL As String = " SELECT * FROM " & objBaseRecordObject.GetTableName()
        Dim tblName = objBaseRecordObject.GetTableName()
        Dim strCriteria As String = ""

        ' Each clause is prefixed with " and " unless it is the first. For example,
        ' gudTimeOffTypeId "X" and strName "vac" give " T.TimeOffTypeId = 'X' and  T.Name like
        ' '%vac%'", where T is the table name.
        If gudTimeOffTypeId.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ") & " " & tblName & ".TimeOffTypeId = '" & Replace(gudTimeOffTypeId, "'", "''") & "'"
        End If
        If strName.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ") & " " & tblName & ".Name like '%" & Replace(strName, "'", "''") & "%'"
        End If
        If strIsRequestRequired.Length > 0 Then
            ' Unlike the other filters, this value is not wrapped in quotes here, because
            ' FormatRequestRequired returns a numeric, boolean or already-quoted literal.
            strCriteria += IIf(strCriteria = "", "", " and ") & " " & tblName & ".IsRequestRequired = " & FormatRequestRequired(strIsRequestRequired)
        End If
        If gudStatusId.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ") & " " & tblName & ".StatusId = '" & Replace(gudStatusId, "'", "''") & "'"
        End If
        If dtStatusChangeDate <> #1/1/1900# Then
            ' Date filters compare with '=' against the text Utilities.SqlDate produces, not
            ' against a range.
            strCriteria += IIf(strCriteria = "", "", " and ") & " " & tblName & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If
        If dtCreationDate <> #1/1/1900# Then
            strCriteria += IIf(strCriteria = "", "", " and ") & " " & tblName & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If
        If gudCreatedById.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ") & " " & tblName & ".CreatedById = '" & Replace(gudCreatedById, "'", "''") & "'"
        End If
        If dtModificationDate <> #1/1/1900# Then
            strCriteria += IIf(strCriteria = "", "", " and ") & " " & tblName & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If
        If gudModifyById.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ") & " " & tblName & ".ModifyById = '" & Replace(gudModifyById, "'", "''") & "'"
        End If
        If gudAccountId.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ") & " " & tblName & ".AccountId = '" & Replace(gudAccountId, "'", "''") & "'"
        End If
        If strStatus.Length > 0 Then
            ' Status and account names are resolved through subqueries on tblStatus and
            ' tblAccount. A partial name can match several ids, and rows with any of them are
            ' kept.
            strCriteria += IIf(strCriteria = "", "", " and ") & " " & tblName & ".StatusId in (Select StatusId from tblStatus where Name like '%" & Replace(strStatus, "'", "''") & "%')"
        End If
        If strAccount.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ") & " " & tblName & ".AccountId in (Select AccountId from tblAccount where Name like '%" & Replace(strAccount, "'", "''") & "%')"
        End If
        ' On by default, this excludes rows with one fixed StatusId whatever the other filters
        ' are. An explicit gudStatusId equal to that id therefore returns nothing.
        If bWithOutDelete Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria += " " & tblName & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If
        ' The leading space of the first clause separates it from " where". The statement stays
        ' unfiltered only when bWithOutDelete is False and no filter is set.
        strSQL += IIf(strCriteria = "", "", " where") & strCriteria
        strSQL += " ORDER BY " & tblName & ".CreationDate " & " DESC"

        GetTimeOffTypes = Search(strSQL)
    End Function
    ''' <summary>
    ''' Turns the request-required filter into a SQL literal. Text that parses as an integer after
    ''' trimming is returned unquoted in invariant form (" 01 " gives "1"). Otherwise, text that
    ''' parses as a Boolean becomes "True" or "False". Anything else is quoted with its single
    ''' quotes doubled ("yes" gives "'yes'").
    ''' </summary>
    Private Shared Function FormatRequestRequired(ByVal strValue As String) As String
        Dim iValue As Integer
        Dim bValue As Boolean
        If Integer.TryParse(strValue.Trim(), Globalization.NumberStyles.Integer, Globalization.CultureInfo.InvariantCulture, iValue) Then
            Return iValue.ToString(Globalization.CultureInfo.InvariantCulture)
        ElseIf Boolean.TryParse(strValue.Trim(), bValue) Then
            Return bValue.ToString()
        End If
        Return "'" & Replace(strValue, "'", "''") & "'"
    End Function
    ''' <summary>
    ''' Uses the same filters as GetTimeOffTypes, except that request-required is a Boolean. Callers
    ''' may also choose the select list and add join text, and the result is only the first table of
    ''' the returned DataSet.
    ''' </summary>
    Public Function GetTimeOffTypeDataTable(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudTimeOffTypeId As String = "", Optional ByVal strName As String = "", Optional ByVal bIsRequestRequired As Boolean = Nothing, Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As Date = #1/1/1900#, Optional ByVal dtCreationDate As Date = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As Date = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "", Optional ByVal strfield() As String = Nothing, Optional ByVal strJoin() As String = Nothing) As DataTable
        Dim strSQL As String = " SELECT "
        Dim tblName = objBaseRecordObject.GetTableName()
        Dim strCriteria As String = ""
        Dim i As Integer = 0
        Dim Fields As String
        Dim Join As String
        ' Without strfield every column is selected. Otherwise the given names are joined with ",
        ' ", and the FROM clause follows the last one. A non-Nothing but empty array adds no FROM
        ' clause.
        If strfield Is Nothing Then
            strSQL = strSQL & " * FROM " & objBaseRecordObject.GetTableName()
        Else
            i = 0
            For Each Fields In strfield
                ' The last element gets the FROM clause; for example, {"Name", "AccountId"} gives
                ' " SELECT Name, AccountId FROM " followed by the table name.
                If i = strfield.Count() - 1 Then
                    strSQL = strSQL + Fields + " FROM " & objBaseRecordObject.GetTableName()
                Else
                    strSQL = strSQL + Fields + ", "
                End If
                i = i + 1
            Next
        End If
        ' Join strings are appended as given, each after a space, between FROM and the where
        ' clause, so each must be complete SQL. The criteria below stay qualified with the main
        ' table's name, so they remain unambiguous when joined tables have columns with the same
        ' names.
        If Not strJoin Is Nothing Then
            For Each Join In strJoin
                strSQL = strSQL + " " + Join
            Next
        End If


        If gudTimeOffTypeId.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ") & " " & tblName & ".TimeOffTypeId = '" & Replace(gudTimeOffTypeId, "'", "''") & "'"
        End If
        If strName.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ") & " " & tblName & ".Name like '%" & Replace(strName, "'", "''") & "%'"
        End If
        ' A Boolean has no unset state, so only True adds this filter, which then compares with 1.
        ' False, the default, leaves the column unfiltered.
        If bIsRequestRequired Then
            strCriteria += IIf(strCriteria = "", "", " and ") & " " & tblName & ".IsRequestRequired = " & If(bIsRequestRequired, "1", "0") & ""
        End If
        If gudStatusId.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ") & " " & tblName & ".StatusId = '" & Replace(gudStatusId, "'", "''") & "'"
        End If
        If dtStatusChangeDate <> #1/1/1900# Then
            strCriteria += IIf(strCriteria = "", "", " and ") & " " & tblName & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If
        If dtCreationDate <> #1/1/1900# Then
            strCriteria += IIf(strCriteria = "", "", " and ") & " " & tblName & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If
        If gudCreatedById.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ") & " " & tblName & ".CreatedById = '" & Replace(gudCreatedById, "'", "''") & "'"
        End If
        If dtModificationDate <> #1/1/1900# Then
            strCriteria += IIf(strCriteria = "", "", " and ") & " " & tblName & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If
        If gudModifyById.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ") & " " & tblName & ".ModifyById = '" & Replace(gudModifyById, "'", "''") & "'"
        End If
        If gudAccountId.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ") & " " & tblName & ".AccountId = '" & Replace(gudAccountId, "'", "''") & "'"
        End If
        If strStatus.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ") & " " & tblName & ".StatusId in (Select StatusId from tblStatus where Name like '%" & Replace(strStatus, "'", "''") & "%')"
        End If
        If strAccount.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ") & " " & tblName & ".AccountId in (Select AccountId from tblAccount where Name like '%" & Replace(strAccount, "'", "''") & "%')"
        End If
        ' This is the same fixed StatusId exclusion as in GetTimeOffTypes, and it is also on by
        ' default.
        If bWithOutDelete Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria += " " & tblName & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If
        strSQL += IIf(strCriteria = "", "", " where") & strCriteria
        strSQL += " ORDER BY " & tblName & ".CreationDate " & " DESC"

        ' Only the first table of the DataSet reaches the caller.
        GetTimeOffTypeDataTable = GetDataSet(strSQL).Tables(0)
    End Function
End Class
