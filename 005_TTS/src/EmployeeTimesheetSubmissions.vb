''' <summary>
''' Builds SQL queries over the timesheet submission table and runs them through the inherited
''' BaseTable helpers. It returns matches as a DataTable, as a list of record objects, or as a
''' single record, and it deletes rows by primary key. Each finder turns its optional arguments into
''' equality, year-and-month or LIKE conditions, skips any argument left at its default, joins the
''' conditions with and, and appends them after where. The single-record lookup calls the list
''' finder with only the employee, account and month set, and keeps the first hit. Id and
''' search-text arguments pass through EscapeSql before they are placed in the query text.
''' </summary>
Public Class EmployeeTimesheetSubmissions
    Inherits BaseTable

    ''' <summary>
    ''' The base class receives a new EmployeeTimesheetSubmission instance. The methods below take
    ''' the table name, and for deletes the primary key column name, from objBaseRecordObject
    ''' instead of spelling them out, so the generated SQL follows whatever those calls return.
    ''' </summary>
    Public Sub New()
        MyBase.New(New EmployeeTimesheetSubmission)
    End Sub

    ''' <summary>
    ''' Doubles every single quote so that a value can sit inside a quoted SQL string literal
    ''' without ending it early. For example, it's becomes it''s, which the database reads back as
    ''' it's.
    ''' </summary>
    Private Shared Function EscapeSql(ByVal strValue As String) As String
        ' Nothing comes back as Nothing instead of raising an error. In the two finders every
        ' escaped string has already had its Length read, so a Nothing argument there fails
        ' earlier, before it reaches this function.
        If strValue Is Nothing Then Return strValue
        Return strValue.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Returns the raw query result as a DataTable. strfield optionally lists the columns to
    ''' select, and strJoin optionally supplies join clauses that go in verbatim after the table
    ''' name. Filters follow a default-means-off convention: an empty string, the default date, or
    ''' an hour of zero or less adds no condition. String arguments must not be Nothing, because
    ''' each one's Length is read without a check.
    ''' </summary>
    Public Function GetEmployeeTimesheetSubmissionDataTable(Optional ByVal gudEmployeeTimesheetSubmissionId As String = "", Optional ByVal gudEmployeeId As String = "", Optional ByVal dtDay31 As DateTime = #1/1/1900#, Optional ByVal dcHour31 As Decimal = Nothing, Optional ByVal dtDay30 As DateTime = #1/1/1900#, Optional ByVal dcHour30 As Decimal = Nothing, Optional ByVal dtDay29 As DateTime = #1/1/1900#, Optional ByVal dcHour29 As Decimal = Nothing, Optional ByVal dtDay28 As DateTime = #1/1/1900#, Optional ByVal dcHour28 As Decimal = Nothing, Optional ByVal dtDay27 As DateTime = #1/1/1900#, Optional ByVal dcHour27 As Decimal = Nothing, Optional ByVal dtDay26 As DateTime = #1/1/1900#, Optional ByVal dcHour26 As Decimal = Nothing, Optional ByVal dtDay25 As DateTime = #1/1/1900#, Optional ByVal dcHour25 As Decimal = Nothing, Optional ByVal dtDay24 As DateTime = #1/1/1900#, Optional ByVal dcHour24 As Decimal = Nothing, Optional ByVal dtDay23 As DateTime = #1/1/1900#, Optional ByVal dcHour23 As Decimal = Nothing, Optional ByVal dtDay22 As DateTime = #1/1/1900#, Optional ByVal dcHour22 As Decimal = Nothing, Optional ByVal dtDay21 As DateTime = #1/1/1900#, Optional ByVal dcHour21 As Decimal = Nothing, Optional ByVal dtDay20 As DateTime = #1/1/1900#, Optional ByVal dcHour20 As Decimal = Nothing, Optional ByVal dtDay19 As DateTime = #1/1/1900#, Optional ByVal dcHour19 As Decimal = Nothing, Optional ByVal dtDay18 As DateTime = #1/1/1900#, Optional ByVal dcHour18 As Decimal = Nothing, Optional ByVal dtDay17 As DateTime = #1/1/1900#, Optional ByVal dcHour17 As Decimal = Nothing, Optional ByVal dtDay16 As DateTime = #1/1/1900#, Optional ByVal dcHour16 As Decimal = Nothing, Optional ByVal dtDay15 As DateTime = #1/1/1900#, Optional ByVal dcHour15 As Decimal = Nothing, Optional ByVal dtDay14 As DateTime = #1/1/1900#, Optional ByVal dcHour14 As Decimal = Nothing, Optional ByVal dtDay13 As DateTime = #1/1/1900#, Optional ByVal dcHour13 As Decimal = Nothing, Optional ByVal dtDay12 As DateTime = #1/1/1900#, Optional ByVal dcHour12 As Decimal = Nothing, Optional ByVal dtDay11 As DateTime = #1/1/1900#, Optional ByVal dcHour11 As Decimal = Nothing, Optional ByVal dtDay10 As DateTime = #1/1/1900#, Optional ByVal dcHour10 As Decimal = Nothing, Optional ByVal dtDay9 As DateTime = #1/1/1900#, Optional ByVal dcHour9 As Decimal = Nothing, Optional ByVal dtDay8 As DateTime = #1/1/1900#, Optional ByVal dcHour8 As Decimal = Nothing, Optional ByVal dtDay7 As DateTime = #1/1/1900#, Optional ByVal dcHour7 As Decimal = Nothing, Optional ByVal dtDay6 As DateTime = #1/1/1900#, Optional ByVal dcHour6 As Decimal = Nothing, Optional ByVal dtDay5 As DateTime = #1/1/1900#, Optional ByVal dcHour5 As Decimal = Nothing, Optional ByVal dtDay4 As DateTime = #1/1/1900#, Optional ByVal dcHour4 As Decimal = Nothing, Optional ByVal dtDay3 As DateTime = #1/1/1900#, Optional ByVal dcHour3 As Decimal = Nothing, Optional ByVal dtDay2 As DateTime = #1/1/1900#, Optional ByVal dcHour2 As Decimal = Nothing, Optional ByVal dtDay1 As DateTime = #1/1/1900#, Optional ByVal dcHour1 As Decimal = Nothing, Optional ByVal gudAccountId As String = "", Optional ByVal dtDateMonth As DateTime = #1/1/1900#, Optional ByVal strEmployee As String = "", Optional ByVal strAccount As String = "", Optional ByVal strfield() As String = Nothing, Optional ByVal strJoin() As String = Nothing) As DataTable

        ' The text is assembled in a fixed order: the column list with FROM, then the joins, then
        ' the where clause. Each strJoin entry must therefore be a complete join clause that can
        ' directly follow the table name.
        Dim strSQL As String = " SELECT "

        ' Every condition is prefixed with this table name. That keeps column references
        ' unambiguous when a joined table has a column with the same name, such as EmployeeId.
        Dim tableName As String = objBaseRecordObject.GetTableName()
        Dim strWhereString As String = "" 'Building up the Where Parameters depending on the method parameters
        'Select the desired Columns
        If strfield Is Nothing Then
            ' With no column list, the query selects every column. When joins are present, SELECT
            ' * also returns the columns of every joined table, so the DataTable can hold more
            ' columns than the submission table has.
            strSQL = strSQL + " * FROM " + objBaseRecordObject.GetTableName()
        Else
            ' i tracks the position in the array so the last column can be recognised. The loop
            ' writes a comma after every column except the last, and it writes the FROM clause
            ' only after the last one.
            Dim i As Integer = 0
            For Each col As String In strfield
                ' strfield.Count equals the array length. An empty array never reaches this
                ' branch, so no FROM clause would be written; callers that pass strfield must
                ' supply at least one column.
                If i = strfield.Count - 1 Then
                    ' Example: with strfield = {"EmployeeId", "Hour1"} and a table named T, the
                    ' text becomes " SELECT EmployeeId, Hour1 FROM T".
                    strSQL = strSQL + col + " FROM " + objBaseRecordObject.GetTableName()
                Else
                    ' Entries are inserted exactly as given. A caller can qualify a column with
                    ' its table name to choose between same-named columns that a join brings in.
                    strSQL = strSQL + col + ", "
                End If
                i = i + 1
            Next

        End If
        'Adding Joins
        If Not strJoin Is Nothing Then
            ' Join strings are added in array order, each after a single space. The order matters
            ' when a later join refers to a table that an earlier join introduced.
            For Each strjn As String In strJoin
                ' Nothing is added between the joins except the space, so each entry must carry
                ' its own JOIN keyword and ON condition.
                strSQL = strSQL + " " + strjn
            Next
        End If
        'Adding Parameters
        If gudEmployeeTimesheetSubmissionId.Length > 0 Then
            ' IIf puts " and " before every condition except the first, because strWhereString
            ' stays empty only until the first filter is added. The same two-step pattern repeats
            ' for every filter below, so a new filter column needs a matching block in both
            ' finders.
            strWhereString += IIf(strWhereString = "", "", " and ")
            ' Ids are compared as quoted text. For a table T and an id abc, this appends "
            ' T.EmployeeTimesheetSubmissionId = 'abc'". The leading space lets the condition join
            ' cleanly to " where" or " and ".
            strWhereString += " " + tableName + ".EmployeeTimesheetSubmissionId = '" & EscapeSql(gudEmployeeTimesheetSubmissionId) & "'"
        End If


        ' Filters are combined with and only. Passing both a submission id and an employee id
        ' returns rows that match both; no argument asks for either one.
        If gudEmployeeId.Length > 0 Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            ' An empty gudEmployeeId drops this condition, so the search then covers all
            ' employees.
            strWhereString += " " + tableName + ".EmployeeId = '" & EscapeSql(gudEmployeeId) & "'"
        End If


        ' The test compares the full DateTime with the default, time part included. Any other
        ' value, even one on the same calendar day but with a time, turns the Day31 filter on.
        If dtDay31 <> #1/1/1900# Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            ' The date is quoted and formatted by Utilities.SqlDate, and the column must equal
            ' that formatted value. Each DayN column is matched separately. The blocks run from
            ' Day31 down to Day1 because the parameters are declared in that order.
            strWhereString += " " + tableName + ".Day31 = '" & Utilities.SqlDate(dtDay31) & "'"
        End If


        ' The Nothing default of a Decimal is zero, so this test treats zero and negative hours as
        ' no filter. As a result, a caller cannot search for rows whose Hour31 equals zero.
        If dcHour31 > 0 Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            ' Numbers are written unquoted through Utilities.SqlNumber. For example, dcHour31 =
            ' 7.5 appends a condition comparing Hour31 with the formatted 7.5.
            strWhereString += " " + tableName + ".Hour31 = " & Utilities.SqlNumber(dcHour31) & ""
        End If


        ' Day30 and Hour30 follow the same rules as the Day31 pair. Only the column number changes
        ' in each block down to Day1.
        If dtDay30 <> #1/1/1900# Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Day30 = '" & Utilities.SqlDate(dtDay30) & "'"
        End If


        If dcHour30 > 0 Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Hour30 = " & Utilities.SqlNumber(dcHour30) & ""
        End If


        If dtDay29 <> #1/1/1900# Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Day29 = '" & Utilities.SqlDate(dtDay29) & "'"
        End If


        If dcHour29 > 0 Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Hour29 = " & Utilities.SqlNumber(dcHour29) & ""
        End If


        If dtDay28 <> #1/1/1900# Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Day28 = '" & Utilities.SqlDate(dtDay28) & "'"
        End If


        If dcHour28 > 0 Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Hour28 = " & Utilities.SqlNumber(dcHour28) & ""
        End If


        If dtDay27 <> #1/1/1900# Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Day27 = '" & Utilities.SqlDate(dtDay27) & "'"
        End If


        If dcHour27 > 0 Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Hour27 = " & Utilities.SqlNumber(dcHour27) & ""
        End If


        If dtDay26 <> #1/1/1900# Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Day26 = '" & Utilities.SqlDate(dtDay26) & "'"
        End If


        ' Each DayN and HourN pair is independent. Supplying dcHour26 does not require dtDay26,
        ' and supplying both adds two separate and-joined conditions.
        If dcHour26 > 0 Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Hour26 = " & Utilities.SqlNumber(dcHour26) & ""
        End If


        If dtDay25 <> #1/1/1900# Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Day25 = '" & Utilities.SqlDate(dtDay25) & "'"
        End If


        If dcHour25 > 0 Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Hour25 = " & Utilities.SqlNumber(dcHour25) & ""
        End If


        If dtDay24 <> #1/1/1900# Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Day24 = '" & Utilities.SqlDate(dtDay24) & "'"
        End If


        If dcHour24 > 0 Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Hour24 = " & Utilities.SqlNumber(dcHour24) & ""
        End If


        If dtDay23 <> #1/1/1900# Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Day23 = '" & Utilities.SqlDate(dtDay23) & "'"
        End If


        If dcHour23 > 0 Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Hour23 = " & Utilities.SqlNumber(dcHour23) & ""
        End If


        If dtDay22 <> #1/1/1900# Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Day22 = '" & Utilities.SqlDate(dtDay22) & "'"
        End If


        If dcHour22 > 0 Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Hour22 = " & Utilities.SqlNumber(dcHour22) & ""
        End If


        If dtDay21 <> #1/1/1900# Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Day21 = '" & Utilities.SqlDate(dtDay21) & "'"
        End If


        If dcHour21 > 0 Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Hour21 = " & Utilities.SqlNumber(dcHour21) & ""
        End If


        ' The order in which conditions are appended changes only the SQL text, not which rows
        ' match, because all the conditions are and-joined.
        If dtDay20 <> #1/1/1900# Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Day20 = '" & Utilities.SqlDate(dtDay20) & "'"
        End If


        If dcHour20 > 0 Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Hour20 = " & Utilities.SqlNumber(dcHour20) & ""
        End If


        If dtDay19 <> #1/1/1900# Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Day19 = '" & Utilities.SqlDate(dtDay19) & "'"
        End If


        If dcHour19 > 0 Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Hour19 = " & Utilities.SqlNumber(dcHour19) & ""
        End If


        If dtDay18 <> #1/1/1900# Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Day18 = '" & Utilities.SqlDate(dtDay18) & "'"
        End If


        If dcHour18 > 0 Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Hour18 = " & Utilities.SqlNumber(dcHour18) & ""
        End If


        If dtDay17 <> #1/1/1900# Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Day17 = '" & Utilities.SqlDate(dtDay17) & "'"
        End If


        If dcHour17 > 0 Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Hour17 = " & Utilities.SqlNumber(dcHour17) & ""
        End If


        If dtDay16 <> #1/1/1900# Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Day16 = '" & Utilities.SqlDate(dtDay16) & "'"
        End If


        If dcHour16 > 0 Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Hour16 = " & Utilities.SqlNumber(dcHour16) & ""
        End If


        If dtDay15 <> #1/1/1900# Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Day15 = '" & Utilities.SqlDate(dtDay15) & "'"
        End If


        If dcHour15 > 0 Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Hour15 = " & Utilities.SqlNumber(dcHour15) & ""
        End If


        If dtDay14 <> #1/1/1900# Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Day14 = '" & Utilities.SqlDate(dtDay14) & "'"
        End If


        If dcHour14 > 0 Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Hour14 = " & Utilities.SqlNumber(dcHour14) & ""
        End If


        If dtDay13 <> #1/1/1900# Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Day13 = '" & Utilities.SqlDate(dtDay13) & "'"
        End If


        If dcHour13 > 0 Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Hour13 = " & Utilities.SqlNumber(dcHour13) & ""
        End If


        If dtDay12 <> #1/1/1900# Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Day12 = '" & Utilities.SqlDate(dtDay12) & "'"
        End If


        If dcHour12 > 0 Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Hour12 = " & Utilities.SqlNumber(dcHour12) & ""
        End If


        If dtDay11 <> #1/1/1900# Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Day11 = '" & Utilities.SqlDate(dtDay11) & "'"
        End If


        ' Hour filters add up. For example, dcHour11 = 8 together with dcHour10 = 4 yields two
        ' conditions, so only rows with both values match.
        If dcHour11 > 0 Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Hour11 = " & Utilities.SqlNumber(dcHour11) & ""
        End If


        If dtDay10 <> #1/1/1900# Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Day10 = '" & Utilities.SqlDate(dtDay10) & "'"
        End If


        If dcHour10 > 0 Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Hour10 = " & Utilities.SqlNumber(dcHour10) & ""
        End If


        If dtDay9 <> #1/1/1900# Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Day9 = '" & Utilities.SqlDate(dtDay9) & "'"
        End If


        If dcHour9 > 0 Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Hour9 = " & Utilities.SqlNumber(dcHour9) & ""
        End If


        If dtDay8 <> #1/1/1900# Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Day8 = '" & Utilities.SqlDate(dtDay8) & "'"
        End If


        If dcHour8 > 0 Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Hour8 = " & Utilities.SqlNumber(dcHour8) & ""
        End If


        If dtDay7 <> #1/1/1900# Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Day7 = '" & Utilities.SqlDate(dtDay7) & "'"
        End If


        If dcHour7 > 0 Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Hour7 = " & Utilities.SqlNumber(dcHour7) & ""
        End If


        ' The default-means-off rule also applies here: dtDay6 left at the default date adds
        ' nothing to the where clause.
        If dtDay6 <> #1/1/1900# Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Day6 = '" & Utilities.SqlDate(dtDay6) & "'"
        End If


        If dcHour6 > 0 Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Hour6 = " & Utilities.SqlNumber(dcHour6) & ""
        End If


        If dtDay5 <> #1/1/1900# Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Day5 = '" & Utilities.SqlDate(dtDay5) & "'"
        End If


        If dcHour5 > 0 Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Hour5 = " & Utilities.SqlNumber(dcHour5) & ""
        End If


        If dtDay4 <> #1/1/1900# Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Day4 = '" & Utilities.SqlDate(dtDay4) & "'"
        End If


        If dcHour4 > 0 Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Hour4 = " & Utilities.SqlNumber(dcHour4) & ""
        End If


        If dtDay3 <> #1/1/1900# Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Day3 = '" & Utilities.SqlDate(dtDay3) & "'"
        End If


        If dcHour3 > 0 Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Hour3 = " & Utilities.SqlNumber(dcHour3) & ""
        End If


        If dtDay2 <> #1/1/1900# Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Day2 = '" & Utilities.SqlDate(dtDay2) & "'"
        End If


        If dcHour2 > 0 Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Hour2 = " & Utilities.SqlNumber(dcHour2) & ""
        End If


        ' Day1 is the last day filter. The final date/hour pair in the parameter list is Day1 and
        ' Hour1.
        If dtDay1 <> #1/1/1900# Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Day1 = '" & Utilities.SqlDate(dtDay1) & "'"
        End If


        ' As with every hour block, only a strictly positive dcHour1 adds a condition.
        If dcHour1 > 0 Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Hour1 = " & Utilities.SqlNumber(dcHour1) & ""
        End If


        ' The account filter works like the employee filter: an exact, quoted, escaped match on
        ' AccountId.
        If gudAccountId.Length > 0 Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".AccountId = '" & EscapeSql(gudAccountId) & "'"
        End If


        ' In this finder, DateMonth must equal the formatted date exactly, including its day. The
        ' list finder compares only year and month, so the two finders can return different rows
        ' for the same dtDateMonth.
        If dtDateMonth <> #1/1/1900# Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".DateMonth = '" & Utilities.SqlDate(dtDateMonth) & "'"
        End If

        ' The employee search matches the text against the first and last name joined by one
        ' space, with % on both sides. It therefore finds any full name that contains the text,
        ' including text that spans the space between the two names.
        If strEmployee.Length > 0 Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            ' tblEmployee is named directly rather than through a record object. Only quotes are
            ' escaped, so a % or _ inside strEmployee still acts as a LIKE wildcard.
            strWhereString += " " + tableName + ".EmployeeId in (Select EmployeeId from tblEmployee where FirstName + ' ' + LastName like '%" & EscapeSql(strEmployee) & "%')"
        End If


        ' The account search is a substring match on the account's Name, with the same wildcard
        ' behaviour as the employee search.
        If strAccount.Length > 0 Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            ' Both subqueries use IN, so an employee or account whose name matches several rows
            ' still counts once per submission row.
            strWhereString += " " + tableName + ".AccountId in (Select AccountId from tblAccount where Name like '%" & EscapeSql(strAccount) & "%')"
        End If

        ' " where" is added only when at least one condition exists; otherwise every row of the
        ' table and its joins is returned. Because the condition text already starts with a space,
        ' the result reads " where T.X = '...'".
        strSQL += IIf(strWhereString = "", "", " where") & strWhereString

        ' BaseTable.GetDataSet runs the text, and the first table of the returned DataSet becomes
        ' the result. Tables(0) requires that DataSet to hold at least one table.
        GetEmployeeTimesheetSubmissionDataTable = BaseTable.GetDataSet(strSQL).Tables(0)

    End Function


    ''' <summary>
    ''' Looks up the submission for one employee, account and month. dtDate is passed on as
    ''' dtDateMonth, and the list finder compares only its year and month, so any date inside the
    ''' wanted month finds the same row.
    ''' </summary>
    Public Function GetEmployeeTimesheetSubmission(ByVal gudEmployeeId As String, ByVal gudAccountId As String, ByVal dtDate As Date) As EmployeeTimesheetSubmission
        ' The result starts as a new empty record, so callers receive an object rather than
        ' Nothing when no row matches. They must tell a real match from an empty record by its
        ' contents.
        GetEmployeeTimesheetSubmission = New EmployeeTimesheetSubmission
        Dim aryEmployeeTimesheetSubmissions As ArrayList
        aryEmployeeTimesheetSubmissions = New ArrayList
        ' The arguments are positional. After the empty submission id and the employee id come 31
        ' date/hour pairs left at their defaults, then the account id, then dtDate as dtDateMonth.
        ' Inserting or reordering parameters in GetEmployeeTimesheetSubmissions would silently
        ' shift these values. An empty gudEmployeeId or gudAccountId drops that filter and widens
        ' the search.
        aryEmployeeTimesheetSubmissions = Me.GetEmployeeTimesheetSubmissions("", gudEmployeeId, #1/1/1900#, Nothing, #1/1/1900#, Nothing, #1/1/1900#, Nothing, #1/1/1900#, Nothing, #1/1/1900#, Nothing, #1/1/1900#, Nothing, #1/1/1900#, Nothing, #1/1/1900#, Nothing, #1/1/1900#, Nothing, #1/1/1900#, Nothing, #1/1/1900#, Nothing, #1/1/1900#, Nothing, #1/1/1900#, Nothing, #1/1/1900#, Nothing, #1/1/1900#, Nothing, #1/1/1900#, Nothing, #1/1/1900#, Nothing, #1/1/1900#, Nothing, #1/1/1900#, Nothing, #1/1/1900#, Nothing, #1/1/1900#, Nothing, #1/1/1900#, Nothing, #1/1/1900#, Nothing, #1/1/1900#, Nothing, #1/1/1900#, Nothing, #1/1/1900#, Nothing, #1/1/1900#, Nothing, #1/1/1900#, Nothing, #1/1/1900#, Nothing, #1/1/1900#, Nothing, #1/1/1900#, Nothing, gudAccountId, dtDate)
        ' Only the first element is used. The query has no ORDER BY, so when several rows share an
        ' employee, account and month, the database decides which one comes first.
        If aryEmployeeTimesheetSubmissions.Count > 0 Then
            ' ArrayList items are typed as Object. Assigning one to the typed return value relies
            ' on implicit conversion, which fails at run time if the list holds some other type.
            GetEmployeeTimesheetSubmission = aryEmployeeTimesheetSubmissions(0)
        End If

    End Function

    'Returns an ArrayList of EmployeeTimesheetSubmission objects filled with the data taken from the input parameters
    Public Function GetEmployeeTimesheetSubmissions(Optional ByVal gudEmployeeTimesheetSubmissionId As String = "", Optional ByVal gudEmployeeId As String = "", Optional ByVal dtDay31 As DateTime = #1/1/1900#, Optional ByVal dcHour31 As Decimal = Nothing, Optional ByVal dtDay30 As DateTime = #1/1/1900#, Optional ByVal dcHour30 As Decimal = Nothing, Optional ByVal dtDay29 As DateTime = #1/1/1900#, Optional ByVal dcHour29 As Decimal = Nothing, Optional ByVal dtDay28 As DateTime = #1/1/1900#, Optional ByVal dcHour28 As Decimal = Nothing, Optional ByVal dtDay27 As DateTime = #1/1/1900#, Optional ByVal dcHour27 As Decimal = Nothing, Optional ByVal dtDay26 As DateTime = #1/1/1900#, Optional ByVal dcHour26 As Decimal = Nothing, Optional ByVal dtDay25 As DateTime = #1/1/1900#, Optional ByVal dcHour25 As Decimal = Nothing, Optional ByVal dtDay24 As DateTime = #1/1/1900#, Optional ByVal dcHour24 As Decimal = Nothing, Optional ByVal dtDay23 As DateTime = #1/1/1900#, Optional ByVal dcHour23 As Decimal = Nothing, Optional ByVal dtDay22 As DateTime = #1/1/1900#, Optional ByVal dcHour22 As Decimal = Nothing, Optional ByVal dtDay21 As DateTime = #1/1/1900#, Optional ByVal dcHour21 As Decimal = Nothing, Optional ByVal dtDay20 As DateTime = #1/1/1900#, Optional ByVal dcHour20 As Decimal = Nothing, Optional ByVal dtDay19 As DateTime = #1/1/1900#, Optional ByVal dcHour19 As Decimal = Nothing, Optional ByVal dtDay18 As DateTime = #1/1/1900#, Optional ByVal dcHour18 As Decimal = Nothing, Optional ByVal dtDay17 As DateTime = #1/1/1900#, Optional ByVal dcHour17 As Decimal = Nothing, Optional ByVal dtDay16 As DateTime = #1/1/1900#, Optional ByVal dcHour16 As Decimal = Nothing, Optional ByVal dtDay15 As DateTime = #1/1/1900#, Optional ByVal dcHour15 As Decimal = Nothing, Optional ByVal dtDay14 As DateTime = #1/1/1900#, Optional ByVal dcHour14 As Decimal = Nothing, Optional ByVal dtDay13 As DateTime = #1/1/1900#, Optional ByVal dcHour13 As Decimal = Nothing, Optional ByVal dtDay12 As DateTime = #1/1/1900#, Optional ByVal dcHour12 As Decimal = Nothing, Optional ByVal dtDay11 As DateTime = #1/1/1900#, Optional ByVal dcHour11 As Decimal = Nothing, Optional ByVal dtDay10 As DateTime = #1/1/1900#, Optional ByVal dcHour10 As Decimal = Nothing, Optional ByVal dtDay9 As DateTime = #1/1/1900#, Optional ByVal dcHour9 As Decimal = Nothing, Optional ByVal dtDay8 As DateTime = #1/1/1900#, Optional ByVal dcHour8 As Decimal = Nothing, Optional ByVal dtDay7 As DateTime = #1/1/1900#, Optional ByVal dcHour7 As Decimal = Nothing, Optional ByVal dtDay6 As DateTime = #1/1/1900#, Optional ByVal dcHour6 As Decimal = Nothing, Optional ByVal dtDay5 As DateTime = #1/1/1900#, Optional ByVal dcHour5 As Decimal = Nothing, Optional ByVal dtDay4 As DateTime = #1/1/1900#, Optional ByVal dcHour4 As Decimal = Nothing, Optional ByVal dtDay3 As DateTime = #1/1/1900#, Optional ByVal dcHour3 As Decimal = Nothing, Optional ByVal dtDay2 As DateTime = #1/1/1900#, Optional ByVal dcHour2 As Decimal = Nothing, Optional ByVal dtDay1 As DateTime = #1/1/1900#, Optional ByVal dcHour1 As Decimal = Nothing, Optional ByVal gudAccountId As String = "", Optional ByVal dtDateMonth As DateTime = #1/1/1900#, Optional ByVal strEmployee As String = "", Optional ByVal strAccount As String = "") As ArrayList

        ' Returns the matching rows as the list built by the inherited Search. This finder always
        ' selects every column of the table with no joins. It builds the same conditions as the
        ' DataTable finder except for dtDateMonth, which is matched here by year and month.
        Dim strSQL As String = " SELECT * FROM " + objBaseRecordObject.GetTableName()

        Dim tableName As String = objBaseRecordObject.GetTableName()
        Dim strWhereString As String = "" 'Building up the Where Parameters depending on the method parameters

        ' From here the blocks mirror the DataTable finder, so a change to one filter usually
        ' needs the same change in both methods.
        If gudEmployeeTimesheetSubmissionId.Length > 0 Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".EmployeeTimesheetSubmissionId = '" & EscapeSql(gudEmployeeTimesheetSubmissionId) & "'"
        End If


        ' An employee id of "" adds no condition. GetEmployeeTimesheetSubmission relies on this
        ' when it forwards an empty id.
        If gudEmployeeId.Length > 0 Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".EmployeeId = '" & EscapeSql(gudEmployeeId) & "'"
        End If


        ' Day filters use the same default-date test as in the DataTable finder, full time part
        ' included.
        If dtDay31 <> #1/1/1900# Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Day31 = '" & Utilities.SqlDate(dtDay31) & "'"
        End If


        ' A non-positive dcHour31 adds nothing, the same rule as in the other finder.
        If dcHour31 > 0 Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Hour31 = " & Utilities.SqlNumber(dcHour31) & ""
        End If


        If dtDay30 <> #1/1/1900# Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Day30 = '" & Utilities.SqlDate(dtDay30) & "'"
        End If


        If dcHour30 > 0 Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Hour30 = " & Utilities.SqlNumber(dcHour30) & ""
        End If


        If dtDay29 <> #1/1/1900# Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Day29 = '" & Utilities.SqlDate(dtDay29) & "'"
        End If


        If dcHour29 > 0 Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Hour29 = " & Utilities.SqlNumber(dcHour29) & ""
        End If


        If dtDay28 <> #1/1/1900# Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Day28 = '" & Utilities.SqlDate(dtDay28) & "'"
        End If


        If dcHour28 > 0 Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Hour28 = " & Utilities.SqlNumber(dcHour28) & ""
        End If


        If dtDay27 <> #1/1/1900# Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Day27 = '" & Utilities.SqlDate(dtDay27) & "'"
        End If


        If dcHour27 > 0 Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Hour27 = " & Utilities.SqlNumber(dcHour27) & ""
        End If


        If dtDay26 <> #1/1/1900# Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Day26 = '" & Utilities.SqlDate(dtDay26) & "'"
        End If


        If dcHour26 > 0 Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Hour26 = " & Utilities.SqlNumber(dcHour26) & ""
        End If


        If dtDay25 <> #1/1/1900# Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            ' Day25 and Hour25 follow the same rules: the default date or an hour of zero or less
            ' means no condition.
            strWhereString += " " + tableName + ".Day25 = '" & Utilities.SqlDate(dtDay25) & "'"
        End If


        If dcHour25 > 0 Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Hour25 = " & Utilities.SqlNumber(dcHour25) & ""
        End If


        If dtDay24 <> #1/1/1900# Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Day24 = '" & Utilities.SqlDate(dtDay24) & "'"
        End If


        If dcHour24 > 0 Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Hour24 = " & Utilities.SqlNumber(dcHour24) & ""
        End If


        If dtDay23 <> #1/1/1900# Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Day23 = '" & Utilities.SqlDate(dtDay23) & "'"
        End If


        If dcHour23 > 0 Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Hour23 = " & Utilities.SqlNumber(dcHour23) & ""
        End If


        If dtDay22 <> #1/1/1900# Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Day22 = '" & Utilities.SqlDate(dtDay22) & "'"
        End If


        If dcHour22 > 0 Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Hour22 = " & Utilities.SqlNumber(dcHour22) & ""
        End If


        If dtDay21 <> #1/1/1900# Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Day21 = '" & Utilities.SqlDate(dtDay21) & "'"
        End If


        If dcHour21 > 0 Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Hour21 = " & Utilities.SqlNumber(dcHour21) & ""
        End If


        If dtDay20 <> #1/1/1900# Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Day20 = '" & Utilities.SqlDate(dtDay20) & "'"
        End If


        If dcHour20 > 0 Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Hour20 = " & Utilities.SqlNumber(dcHour20) & ""
        End If


        If dtDay19 <> #1/1/1900# Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Day19 = '" & Utilities.SqlDate(dtDay19) & "'"
        End If


        If dcHour19 > 0 Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Hour19 = " & Utilities.SqlNumber(dcHour19) & ""
        End If


        If dtDay18 <> #1/1/1900# Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Day18 = '" & Utilities.SqlDate(dtDay18) & "'"
        End If


        If dcHour18 > 0 Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Hour18 = " & Utilities.SqlNumber(dcHour18) & ""
        End If


        If dtDay17 <> #1/1/1900# Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Day17 = '" & Utilities.SqlDate(dtDay17) & "'"
        End If


        If dcHour17 > 0 Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Hour17 = " & Utilities.SqlNumber(dcHour17) & ""
        End If


        If dtDay16 <> #1/1/1900# Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Day16 = '" & Utilities.SqlDate(dtDay16) & "'"
        End If


        If dcHour16 > 0 Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Hour16 = " & Utilities.SqlNumber(dcHour16) & ""
        End If


        If dtDay15 <> #1/1/1900# Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Day15 = '" & Utilities.SqlDate(dtDay15) & "'"
        End If


        If dcHour15 > 0 Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Hour15 = " & Utilities.SqlNumber(dcHour15) & ""
        End If


        If dtDay14 <> #1/1/1900# Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Day14 = '" & Utilities.SqlDate(dtDay14) & "'"
        End If


        If dcHour14 > 0 Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Hour14 = " & Utilities.SqlNumber(dcHour14) & ""
        End If


        ' Any mix of day and hour filters is allowed. Each adds its own and-joined condition in
        ' parameter order.
        If dtDay13 <> #1/1/1900# Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Day13 = '" & Utilities.SqlDate(dtDay13) & "'"
        End If


        If dcHour13 > 0 Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Hour13 = " & Utilities.SqlNumber(dcHour13) & ""
        End If


        If dtDay12 <> #1/1/1900# Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Day12 = '" & Utilities.SqlDate(dtDay12) & "'"
        End If


        If dcHour12 > 0 Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Hour12 = " & Utilities.SqlNumber(dcHour12) & ""
        End If


        If dtDay11 <> #1/1/1900# Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Day11 = '" & Utilities.SqlDate(dtDay11) & "'"
        End If


        If dcHour11 > 0 Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Hour11 = " & Utilities.SqlNumber(dcHour11) & ""
        End If


        If dtDay10 <> #1/1/1900# Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Day10 = '" & Utilities.SqlDate(dtDay10) & "'"
        End If


        If dcHour10 > 0 Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Hour10 = " & Utilities.SqlNumber(dcHour10) & ""
        End If


        If dtDay9 <> #1/1/1900# Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Day9 = '" & Utilities.SqlDate(dtDay9) & "'"
        End If


        If dcHour9 > 0 Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Hour9 = " & Utilities.SqlNumber(dcHour9) & ""
        End If


        If dtDay8 <> #1/1/1900# Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Day8 = '" & Utilities.SqlDate(dtDay8) & "'"
        End If


        If dcHour8 > 0 Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Hour8 = " & Utilities.SqlNumber(dcHour8) & ""
        End If


        If dtDay7 <> #1/1/1900# Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Day7 = '" & Utilities.SqlDate(dtDay7) & "'"
        End If


        If dcHour7 > 0 Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Hour7 = " & Utilities.SqlNumber(dcHour7) & ""
        End If


        If dtDay6 <> #1/1/1900# Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Day6 = '" & Utilities.SqlDate(dtDay6) & "'"
        End If


        If dcHour6 > 0 Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Hour6 = " & Utilities.SqlNumber(dcHour6) & ""
        End If


        If dtDay5 <> #1/1/1900# Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Day5 = '" & Utilities.SqlDate(dtDay5) & "'"
        End If


        If dcHour5 > 0 Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Hour5 = " & Utilities.SqlNumber(dcHour5) & ""
        End If


        If dtDay4 <> #1/1/1900# Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Day4 = '" & Utilities.SqlDate(dtDay4) & "'"
        End If


        If dcHour4 > 0 Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Hour4 = " & Utilities.SqlNumber(dcHour4) & ""
        End If


        If dtDay3 <> #1/1/1900# Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Day3 = '" & Utilities.SqlDate(dtDay3) & "'"
        End If


        If dcHour3 > 0 Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Hour3 = " & Utilities.SqlNumber(dcHour3) & ""
        End If


        If dtDay2 <> #1/1/1900# Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Day2 = '" & Utilities.SqlDate(dtDay2) & "'"
        End If


        If dcHour2 > 0 Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Hour2 = " & Utilities.SqlNumber(dcHour2) & ""
        End If


        If dtDay1 <> #1/1/1900# Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Day1 = '" & Utilities.SqlDate(dtDay1) & "'"
        End If


        ' Hour1 is the last per-day filter. The remaining filters cover the account, the month and
        ' the name searches.
        If dcHour1 > 0 Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".Hour1 = " & Utilities.SqlNumber(dcHour1) & ""
        End If


        ' An exact account match. GetEmployeeTimesheetSubmission supplies this value as its second
        ' argument.
        If gudAccountId.Length > 0 Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".AccountId = '" & EscapeSql(gudAccountId) & "'"
        End If


        ' Only the year and month of dtDateMonth matter here; its day and time are ignored.
        If dtDateMonth <> #1/1/1900# Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            ' Example: a dtDateMonth in year 2000, month 4 appends "  year(T.DateMonth) = 2000 And
            ' Month(T.DateMonth) = 4 ". Year and Month are integers, so no quoting or escaping is
            ' needed. SQL keywords and function names here are not case-sensitive, so the mixed
            ' case of And and Month has no effect.
            strWhereString += "  year(" & tableName & ".DateMonth) = " & dtDateMonth.Year & " And Month(" & tableName & ".DateMonth) = " & dtDateMonth.Month & " "
        End If

        ' The same full-name substring search as in the DataTable finder, through a subquery on
        ' tblEmployee.
        If strEmployee.Length > 0 Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".EmployeeId in (Select EmployeeId from tblEmployee where FirstName + ' ' + LastName like '%" & EscapeSql(strEmployee) & "%')"
        End If


        ' The same account-name substring search as in the DataTable finder, through a subquery on
        ' tblAccount.
        If strAccount.Length > 0 Then
            strWhereString += IIf(strWhereString = "", "", " and ")
            strWhereString += " " + tableName + ".AccountId in (Select AccountId from tblAccount where Name like '%" & EscapeSql(strAccount) & "%')"
        End If


        ' Without any filter, this finder returns every submission in the table.
        strSQL += IIf(strWhereString = "", "", " where") & strWhereString

        ' The finished SQL text goes to the inherited Search, and its ArrayList is returned
        ' unchanged.
        GetEmployeeTimesheetSubmissions = Me.Search(strSQL)

    End Function


    'Will Delete the specified EmployeeTimesheetSubmission from the database
    Public Function DeleteEmployeeTimesheetSubmission(ByVal intEmployeeTimesheetSubmissionId As String) As Boolean
        ' The key column name comes from GetPrimaryFieldName, and the id is compared as quoted,
        ' escaped text. intEmployeeTimesheetSubmissionId is a String despite its prefix, and it is
        ' not length-checked before escaping.
        Dim strSQL As String = " Delete from " & objBaseRecordObject.GetTableName() & " where " & objBaseRecordObject.GetPrimaryFieldName() & " = '" & EscapeSql(intEmployeeTimesheetSubmissionId) & "'"

        ' Returns whatever ExecuteSQL reports. The statement removes every row whose key equals
        ' the given id, which is one row when the key is unique.
        Return ExecuteSQL(strSQL)
    End Function
End Class
