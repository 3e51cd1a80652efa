Imports System.Data
Imports System.Data.SqlClient
Imports System.Collections

''' <summary>
''' Every method builds one SQL string by concatenation and runs it through GetDataSet or Search
''' from BaseTable. Table names come from objBaseRecordObject.GetTableName(), except in
''' GetHoilidays, which names tblHoliday literally.
''' </summary>
Public Class Holidays
    Inherits BaseTable

    ' constructor
    Public Sub New()
        MyBase.New(New Holiday())
    End Sub

    ' doubles single quotes so a value stays inside its SQL string literal
    Private Shared Function SqlQuote(ByVal strValue As String) As String
        ' Example: it's becomes it''s, which SQL Server reads back as a single quote inside the
        ' literal.
        Return Replace(strValue, "'", "''")
    End Function

    '
    '   called by creation page
    ' The instance of Holiday class must be as same as the search fields.
    '
    Public Function GetHolidayDataTable( _
                            Optional ByVal bWithOutDelete As Boolean = True, _
                            Optional ByVal gudHolidayId As String = "", _
                            Optional ByVal dtHolidayDate As DateTime = #1/1/1900#, _
                            Optional ByVal strDescription As String = "", _
                            Optional ByVal gudHolidayTypeId As String = "", _
                            Optional ByVal gudStatusId As String = "", _
                            Optional ByVal dtStatusChangeDate As DateTime = #1/1/1900#, _
                            Optional ByVal dtCreationDate As DateTime = #1/1/1900#, _
                            Optional ByVal gudCreatedById As String = "", _
                            Optional ByVal dtModificationDate As DateTime = #1/1/1900#, _
                            Optional ByVal gudModifyById As String = "", _
                            Optional ByVal gudAccountId As String = "", _
                            Optional ByVal strHolidayType As String = "", _
                            Optional ByVal strStatus As String = "", _
                            Optional ByVal strAccount As String = "", _
                            Optional ByVal strfield() As String = Nothing, _
                            Optional ByVal strJoin() As String = Nothing) _
                            As DataTable
        ' Builds SELECT, optional joins, WHERE and ORDER BY in that order. Each non-empty string
        ' argument and each date other than #1/1/1900# adds one condition, joined with and, so all
        ' given filters must hold at once. With every argument left at its default, the only
        ' condition is the StatusId exclusion from bWithOutDelete.
        Dim ResultDataTable As DataTable
        Dim strSQL As String
        Dim strWhereClause As String
        Dim strTable As String
        Dim strTemp As String
        Dim nCount, nIndex As Integer

        strSQL = " SELECT "
        strTable = objBaseRecordObject.GetTableName()
        strWhereClause = ""

        ' ' ' ' ' ' ' ' '
        ' get the select statement
        ' ' ' ' ' ' ' ' '

        If strfield Is Nothing Then
            ' With no column list every column is selected: " SELECT  * FROM " followed by the
            ' table name.
            strSQL = strSQL & " * " & "FROM " & objBaseRecordObject.GetTableName()
        Else
            nIndex = 0
            ' FROM is appended right after the last column. Example: strfield holding a and b
            ' yields " SELECT a, b FROM " plus the table. An empty array runs no iterations, so
            ' neither columns nor FROM are added.
            For Each strTemp In strfield
                If nIndex = strfield.Count - 1 Then
                    strSQL = strSQL & strTemp & " FROM " & objBaseRecordObject.GetTableName()
                Else
                    strSQL = strSQL & strTemp & ", "
                End If
                nIndex = nIndex + 1
            Next
        End If

        ' Join strings are appended verbatim after FROM and before WHERE, each preceded by a
        ' space. The WHERE conditions below qualify every column with strTable, so same-named
        ' columns from joined tables do not make them ambiguous.
        If strJoin IsNot Nothing Then
            For Each strTemp In strJoin
                strSQL = strSQL & " " + strTemp
            Next
        End If

        ' ' ' ' ' ' ' ' '
        ' get the where clause
        ' ' ' ' ' ' ' ' '

        ' gudHoliday
        If gudHolidayId.Length > 0 Then
            ' IIf puts " and " before every condition except the first, so strWhereClause never
            ' begins with a conjunction.
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & strTable & ".HolidayId" & " = '" & SqlQuote(gudHolidayId) & "'"
        End If

        ' dtHolidayDate
        If dtHolidayDate <> #1/1/1900# Then
            ' Date filters test exact equality with the value formatted by Utilities.SqlDate.
            ' Because #1/1/1900# is the default that switches a filter off, that exact date cannot
            ' be searched for.
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & strTable & ".HolidayDate" & " = '" & Utilities.SqlDate(dtHolidayDate) & "'"
        End If

        ' strDescription
        If strDescription.Length > 0 Then
            ' Description matches as a substring through LIKE with % on both sides. SqlQuote only
            ' doubles quotes, so % or _ typed by a caller still act as wildcards.
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & strTable & ".Description like '%" & SqlQuote(strDescription) & "%'"
        End If

        ' gudHolidayType
        If gudHolidayTypeId.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & strTable & ".HolidayTypeId" & " = '" & SqlQuote(gudHolidayTypeId) & "'"
        End If

        ' gudStatus
        If gudStatusId.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & strTable & ".StatusId" & " = '" & SqlQuote(gudStatusId) & "'"
        End If

        ' dtStatusChangeDate
        If dtStatusChangeDate <> #1/1/1900# Then
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & strTable & ".StatusChangeDate" & " = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If

        ' dtCreationDate
        If dtCreationDate <> #1/1/1900# Then
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & strTable & ".CreationDate" & " = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If

        ' gudCreatedBy
        If gudCreatedById.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & strTable & ".CreatedById" & " = '" & SqlQuote(gudCreatedById) & "'"
        End If

        ' dtModificationDate
        If dtModificationDate <> #1/1/1900# Then
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & strTable & ".ModificationDate" & " = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If

        ' gudModifyBy
        If gudModifyById.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & strTable & ".ModifyById" & " = '" & SqlQuote(gudModifyById) & "'"
        End If

        ' gudAccountId
        If gudAccountId.Length > 0 Then
            ' Account is matched by exact id here and by name through a subquery below; both apply
            ' when both are given.
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & strTable & ".AccountId" & " = '" & SqlQuote(gudAccountId) & "'"
        End If

        If strHolidayType.Length > 0 Then
            ' Name filters match by substring in the related table, so one text can select several
            ' ids through the IN subquery.
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & strTable & ".HolidayTypeId in (Select HolidayTypeId from tblHolidayType where Name like '%" & SqlQuote(strHolidayType) & "%')"
        End If

        If strStatus.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & strTable & ".StatusId in (Select StatusId from tblStatus where Name like '%" & SqlQuote(strStatus) & "%')"
        End If

        If strAccount.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & strTable & ".AccountId in (Select AccountId from tblAccount where Name like '%" & SqlQuote(strAccount) & "%')"
        End If

        'bWithOutDelete
        If bWithOutDelete Then
            ' When bWithOutDelete is True, rows whose StatusId equals this one fixed value are
            ' left out. This still applies if gudStatusId asks for that same value, and the query
            ' then returns no rows.
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & strTable & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If

        ' " where" has no trailing space because every condition already begins with one. Example:
        ' only gudAccountId A plus the default bWithOutDelete gives " where  table.AccountId = 'A'
        ' and  table.StatusId  <> ..." followed by the fixed value.
        strSQL = strSQL + IIf(strWhereClause = "", "", " where") & strWhereClause

        ' Newest created rows come first.
        strSQL += " ORDER BY " & strTable & ".CreationDate  DESC"

        ' Only the first table of the returned DataSet is used.
        ResultDataTable = GetDataSet(strSQL).Tables(0)

        Return ResultDataTable

    End Function



    ' Search
    Public Function IsHoliDayPersent(ByVal dtHolidayDate As DateTime, ByVal strAccountId As String, ByVal strHolidayTypeId As String) As Boolean
        ' Returns True when no row matches the date, account and type, and False when at least one
        ' does.
        Dim strSQL As String
        Dim strWhereClause As String = ""
        Dim ht As ArrayList
        strSQL = "SELECT * FROM " & objBaseRecordObject.GetTableName()

        ' The expression builds a month/day/year string from HolidayDate's parts, leaving out its
        ' time of day, and converts it back to DateTime. dtHolidayDate.Date drops the parameter's
        ' time as well, so the match is by calendar day.
        strSQL = strSQL & " where Convert(DateTime, convert(char,DatePart(MM,HolidayDate))+'/'+DateName(DD,HolidayDate)+'/'+DateName(YYYY,HolidayDate)) = '" & Utilities.SqlDate(dtHolidayDate.Date) & "'"
        strSQL = strSQL & " and AccountId = '" & SqlQuote(strAccountId) & "' and HolidayTypeId = '" & SqlQuote(strHolidayTypeId) & "'"
        ' Only the count of the Search result is used.
        ht = Search(strSQL)
        If ht.Count > 0 Then
            Return False
        End If
        Return True
    End Function


    ' check weather the holidate persent in above date range
    Public Function GetHoliDay(ByVal dtStartHolidayDate As DateTime, _
                               ByVal dtEndHolidayDate As DateTime, _
                               ByVal strAccountId As String, _
                               ByVal strHolidayTypeId As String) As ArrayList
        Dim strSQL As String
        Dim strWhereClause As String = ""
        Dim ht As ArrayList
        ' Returns the records for one account and holiday type whose dates fall within the range.
        strSQL = "SELECT * FROM " & objBaseRecordObject.GetTableName()
        ' Both bounds are inclusive and use the same date-only expression as IsHoliDayPersent.
        strSQL = strSQL & " where Convert(DateTime, convert(char,DatePart(MM,HolidayDate))+'/'+DateName(DD,HolidayDate)+'/'+DateName(YYYY,HolidayDate)) >= '" & Utilities.SqlDate(dtStartHolidayDate.Date) & "'"
        strSQL = strSQL & " and  Convert(DateTime, convert(char,DatePart(MM,HolidayDate))+'/'+DateName(DD,HolidayDate)+'/'+DateName(YYYY,HolidayDate)) <= '" & Utilities.SqlDate(dtEndHolidayDate.Date) & "'"
        strSQL = strSQL & " and AccountId = '" & SqlQuote(strAccountId) & "' and HolidayTypeId = '" & SqlQuote(strHolidayTypeId) & "'"
        ' Results come back earliest date first.
        strSQL = strSQL & " ORDER BY HoliDayDate "
        ht = Search(strSQL)
        Return ht
    End Function


    '  weather between start date and end date holiday persent or not
    Public Function GetHoilidays(ByVal dtStartDate As Date, ByVal dtEndDate As Date, ByVal strAccountId As String) As ArrayList
        Dim strSQL As String
        ' Unlike GetHoliDay, this compares the raw HolidayDate column and has no holiday type,
        ' status or ordering clause. Both bounds are inclusive.
        strSQL = "select * from tblHoliday where '" & Utilities.SqlDate(dtStartDate) & "' <= HolidayDate and '" & Utilities.SqlDate(dtEndDate) & "' >= HolidayDate and AccountId ='" & SqlQuote(strAccountId) & "' "
        Return Search(strSQL)
    End Function

#Region "GetHolidays"
    ' get holidays
    Public Function GetHolidays(Optional ByVal bWithOutDelete As Boolean = True, _
                         Optional ByVal gudHolidayId As String = "", _
                         Optional ByVal dtHolidayDate As DateTime = #1/1/1900#, _
                         Optional ByVal strDescription As String = "", _
                         Optional ByVal gudHolidayTypeId As String = "", _
                         Optional ByVal gudStatusId As String = "", _
                         Optional ByVal dtStatusChangeDate As DateTime = #1/1/1900#, _
                         Optional ByVal dtCreationDate As DateTime = #1/1/1900#, _
                         Optional ByVal gudCreatedById As String = "", _
                         Optional ByVal dtModificationDate As DateTime = #1/1/1900#, _
                         Optional ByVal gudModifyById As String = "", _
                         Optional ByVal gudAccountId As String = "", _
                         Optional ByVal strHolidayType As String = "", _
                         Optional ByVal strStatus As String = "", _
                         Optional ByVal strAccount As String = "") As System.Collections.ArrayList
        Dim strSQL As String
        Dim strWhereClause As String
        Dim strTable As String

        ' Uses the same filters and WHERE assembly as GetHolidayDataTable, but always selects
        ' every column, takes no joins, and returns the Search result instead of a DataTable. A
        ' change to one filter list needs the same change in the other method to keep both
        ' searches alike.
        strSQL = " SELECT * FROM " & objBaseRecordObject.GetTableName()
        strTable = objBaseRecordObject.GetTableName()
        strWhereClause = ""

        ' gudHoliday
        If gudHolidayId.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & strTable & ".HolidayId" & " = '" & SqlQuote(gudHolidayId) & "'"
        End If

        ' dtHolidayDate
        If dtHolidayDate <> #1/1/1900# Then
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & strTable & ".HolidayDate" & " = '" & Utilities.SqlDate(dtHolidayDate) & "'"
        End If

        ' strDescription
        If strDescription.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & strTable & ".Description like '%" & SqlQuote(strDescription) & "%'"
        End If

        ' gudHolidayType
        If gudHolidayTypeId.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & strTable & ".HolidayTypeId" & " = '" & SqlQuote(gudHolidayTypeId) & "'"
        End If

        ' gudStatus
        If gudStatusId.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & strTable & ".StatusId" & " = '" & SqlQuote(gudStatusId) & "'"
        End If

        ' dtStatusChangeDate
        If dtStatusChangeDate <> #1/1/1900# Then
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & strTable & ".StatusChangeDate" & " = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If

        ' dtCreationDate
        If dtCreationDate <> #1/1/1900# Then
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & strTable & ".CreationDate" & " = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If

        ' gudCreatedBy
        If gudCreatedById.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & strTable & ".CreatedById" & " = '" & SqlQuote(gudCreatedById) & "'"
        End If

        ' dtModificationDate
        If dtModificationDate <> #1/1/1900# Then
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & strTable & ".ModificationDate" & " = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If

        ' gudModifyBy
        If gudModifyById.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & strTable & ".ModifyById" & " = '" & SqlQuote(gudModifyById) & "'"
        End If

        ' gudAccountId
        If gudAccountId.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & strTable & ".AccountId" & " = '" & SqlQuote(gudAccountId) & "'"
        End If

        If strHolidayType.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & strTable & ".HolidayTypeId in (Select HolidayTypeId from tblHolidayType where Name like '%" & SqlQuote(strHolidayType) & "%')"
        End If

        If strStatus.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & strTable & ".StatusId in (Select StatusId from tblStatus where Name like '%" & SqlQuote(strStatus) & "%')"
        End If

        If strAccount.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & strTable & ".AccountId in (Select AccountId from tblAccount where Name like '%" & SqlQuote(strAccount) & "%')"
        End If

        'bWithOutDelete
        If bWithOutDelete Then
            ' Same fixed-status exclusion as in GetHolidayDataTable, on by default.
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & strTable & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If

        strSQL = strSQL + IIf(strWhereClause = "", "", " where") & strWhereClause

        strSQL += " ORDER BY " & strTable & ".CreationDate  DESC"

        ' Newest first, as in GetHolidayDataTable, then run through Search from BaseTable.
        Return Search(strSQL)

    End Function

#End Region


End Class
