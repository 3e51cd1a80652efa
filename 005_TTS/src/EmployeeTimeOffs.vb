''' <summary>
''' Builds SQL queries over the employee time-off table and writes audit entries when a time-off
''' record is saved. The three query methods share one shape. Each optional argument left at its
''' default (empty string, zero, or #1/1/1900#) is skipped, and every other one adds a condition
''' joined by " and ". A fixed StatusId exclusion is appended unless bWithOutDelete is False, and
''' rows are ordered by CreationDate. Save compares the incoming record with the stored copy fetched
''' through MyBase.GetById, saves one TimeOffAudit per changed field, and then hands the record to
''' the base Save; every string placed inside quotes passes through SqlEscape first.
''' </summary>
Public Class EmployeeTimeOffs
    Inherits BaseTable

#Region "Constructor"
    ''' <summary>
    ''' BaseTable is given an EmployeeTimeOff instance, and every query below takes its table name
    ''' from the inherited objBaseRecordObject through GetTableName instead of writing it out.
    ''' </summary>
    Sub New()
        MyBase.New(New EmployeeTimeOff())
    End Sub
#End Region

#Region "Functions"
    ''' <summary>
    ''' Ids and dates are matched with =, Description with a contains LIKE, and the text filters
    ''' through name subqueries; unlike the CSV variant, StartDate and EndDate must match exactly
    ''' here. String arguments must be "" rather than Nothing to be skipped, because each is tested
    ''' with .Length, which throws on Nothing.
    ''' </summary>
    Public Function GetEmployeeTimeOffDataTable(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudEmployeeTimeOffId As String = "", _
    Optional ByVal gudTimeOffTypeId As String = "", Optional ByVal dtStartDate As Date = #1/1/1900#, _
    Optional ByVal dtEndDate As Date = #1/1/1900#, Optional ByVal intDayOff As Integer = Nothing, _
    Optional ByVal dcHoursOff As Decimal = Nothing, Optional ByVal strDescription As String = "", _
    Optional ByVal gudEmployeeId As String = "", Optional ByVal gudStatusId As String = "", _
    Optional ByVal dtStatusChangeDate As Date = #1/1/1900#, Optional ByVal dtCreationDate As Date = #1/1/1900#, _
    Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As Date = #1/1/1900#, _
    Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", _
    Optional ByVal dtSubmittedDate As Date = #1/1/1900#, _
    Optional ByVal gudTimeOffPolicyId As String = "", Optional ByVal gudProjectId As String = "", _
    Optional ByVal strTimeOffType As String = "", Optional ByVal strEmployee As String = "", _
    Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "", _
    Optional ByVal strTimeOffPolicy As String = "", Optional ByVal strProject As String = "", _
    Optional ByVal strfield() As String = Nothing, Optional ByVal strJoin() As String = Nothing) As DataTable

        Dim dtReturn As DataTable
        ' The spaces around SELECT let either "*" or the caller's column list be appended
        ' directly.
        Dim strSQL As String = " SELECT "
        Dim strTableName As String = objBaseRecordObject.GetTableName()
        Dim strCriteria As String = ""

        'Fields 
        Dim index As Integer

        ' With no column list every column of the main table is selected, and joined tables add no
        ' columns of their own.
        If strfield Is Nothing Then
            strSQL = strSQL + " * FROM " + objBaseRecordObject.GetTableName()
        Else
            index = 0
            For Each field In strfield
                ' The last element gets " FROM table" instead of a comma, so {"A.Name", "B.Code"}
                ' becomes " SELECT A.Name, B.Code FROM" plus the table name. The column text is
                ' inserted as given, without escaping, so the caller supplies table-qualified
                ' names where joins share column names.
                If index = (Enumerable.Count(strfield) - 1) Then
                    strSQL = strSQL + field & " FROM " & objBaseRecordObject.GetTableName()
                Else
                    strSQL = strSQL + field & ", "
                End If
                index = index + 1
            Next
        End If

        'Join
        If strJoin IsNot Nothing Then
            ' Each join string goes after FROM with one leading space, in array order, so each
            ' must be a complete clause. All conditions below qualify their columns with the main
            ' table name, so joined tables cannot make the WHERE part ambiguous.
            For Each join As String In strJoin
                strSQL = strSQL + " " & join
            Next
        End If

        ' For the first condition strCriteria is still empty, so IIf adds no " and ". With
        ' employee id E1 and status id S1 the result is " tbl.EmployeeId = 'E1' and  tbl.StatusId
        ' = 'S1'", where tbl stands for the name from GetTableName.
        If (gudEmployeeTimeOffId.Length > 0) Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".EmployeeTimeOffId = '" + SqlEscape(gudEmployeeTimeOffId) + "'"
        End If

        If (gudTimeOffTypeId.Length > 0) Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".TimeOffTypeId = '" + SqlEscape(gudTimeOffTypeId) + "'"
        End If

        ' #1/1/1900# marks "not given" for every date argument, so a search for exactly that date
        ' cannot be expressed. Any other date is formatted by Utilities.SqlDate and compared with
        ' =.
        If (dtStartDate <> #1/1/1900#) Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".StartDate = '" & Utilities.SqlDate(dtStartDate) & "'"
        End If

        If (dtEndDate <> #1/1/1900#) Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".EndDate = '" & Utilities.SqlDate(dtEndDate) & "'"
        End If

        ' intDayOff and dcHoursOff default to Nothing, which is 0 for Integer and Decimal. Only
        ' values above 0 add a filter, so zero or a negative value means no condition.
        If (intDayOff > 0) Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".DayOff = " & intDayOff & ""
        End If

        ' The decimal goes through Utilities.SqlNumber and is written without quotes, so HoursOff
        ' must equal it exactly.
        If (dcHoursOff > 0) Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".HoursOff = " & Utilities.SqlNumber(dcHoursOff) & ""
        End If

        ' This is a contains match. SqlEscape only doubles quotes, so any % or _ the caller types
        ' keeps its LIKE meaning.
        If (strDescription.Length > 0) Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".Description like '%" + SqlEscape(strDescription) + "%'"
        End If

        If (gudEmployeeId.Length > 0) Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".EmployeeId = '" + SqlEscape(gudEmployeeId) + "'"
        End If

        If (gudStatusId.Length > 0) Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".StatusId = '" + SqlEscape(gudStatusId) + "'"
        End If

        If (dtStatusChangeDate <> #1/1/1900#) Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If

        If (dtCreationDate <> #1/1/1900#) Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If

        If (gudCreatedById.Length > 0) Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".CreatedById = '" + SqlEscape(gudCreatedById) + "'"
        End If

        If (dtModificationDate <> #1/1/1900#) Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If

        If (gudModifyById.Length > 0) Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".ModifyById = '" + SqlEscape(gudModifyById) + "'"
        End If

        If (gudAccountId.Length > 0) Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".AccountId = '" + SqlEscape(gudAccountId) + "'"
        End If

        If (dtSubmittedDate <> #1/1/1900#) Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".SubmittedDate = '" & Utilities.SqlDate(dtSubmittedDate) & "'"
        End If

        If (gudTimeOffPolicyId.Length > 0) Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".TimeOffPolicyId = '" + SqlEscape(gudTimeOffPolicyId) + "'"
        End If

        If (gudProjectId.Length > 0) Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".ProjectId = '" + SqlEscape(gudProjectId) + "'"
        End If

        ' The text filters match by name instead of id, each through an IN subquery on the related
        ' table. For example, strTimeOffType "Sick" yields TimeOffTypeId in (Select TimeOffTypeId
        ' from tblTimeOffType where Name like '%Sick%'). Giving both an id and a name applies
        ' both.
        If (strTimeOffType.Length > 0) Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".TimeOffTypeId in (Select TimeOffTypeId from tblTimeOffType where Name like '%" + SqlEscape(strTimeOffType) + "%')"
        End If

        If (strEmployee.Length > 0) Then
            ' The employee text is matched against the first and last name joined by one space.
            ' Text that spans the end of a first name, the space and the start of a surname
            ' therefore matches, as does any fragment of either name.
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".EmployeeId in (Select EmployeeId from tblEmployee where FirstName + ' ' + LastName like '%" + SqlEscape(strEmployee) + "%')"
        End If

        If (strStatus.Length > 0) Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".StatusId in (Select StatusId from tblStatus where Name like '%" + SqlEscape(strStatus) + "%')"
        End If

        If (strAccount.Length > 0) Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".AccountId in (Select AccountId from tblAccount where Name like '%" + SqlEscape(strAccount) + "%')"
        End If

        If (strTimeOffPolicy.Length > 0) Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".TimeOffPolicyId in (Select TimeOffPolicyId from tblTimeOffPolicy where Name like '%" + SqlEscape(strTimeOffPolicy) + "%')"
        End If

        If (strProject.Length > 0) Then
            ' The project lookup reads ProjectName, while the other lookup tables are searched on
            ' Name.
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".ProjectId in (Select ProjectId from tblProject where ProjectName like '%" + SqlEscape(strProject) + "%')"
        End If

        ' bWithOutDelete defaults to True, so the fixed StatusId exclusion applies unless False is
        ' passed. It is added last, so with no other filters the WHERE holds only this test. If
        ' gudStatusId is that same value, the two conditions contradict and no rows return.
        If bWithOutDelete Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria + " " + strTableName + ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If

        ' " where" is emitted only when some condition exists, and each condition begins with a
        ' space. Without conditions the query ends right after FROM and any joins.
        strSQL = strSQL + IIf(strCriteria = "", "", " where") + strCriteria
        ' Rows always come back ascending by the main table's CreationDate; rows with equal values
        ' have no set order among themselves.
        strSQL = strSQL + " ORDER BY " + strTableName + ".CreationDate "


        ' Only the first table of the DataSet returned by BaseTable.GetDataSet is used. Its
        ' columns are whatever strfield and strJoin produced.
        dtReturn = BaseTable.GetDataSet(strSQL).Tables(0)
        Return dtReturn
    End Function


    ''' <summary>
    ''' This method builds its query step for step like GetEmployeeTimeOffDataTable, except for the
    ''' two date filters, which form a range. With 3/1 and 3/31, a row from 3/5 to 3/6 is returned,
    ''' while one from 2/28 to 3/2 is left out because its StartDate falls before 3/1. The filter
    ''' blocks are copied into each of the three query methods, so a change to one filter takes
    ''' effect only where it is edited.
    ''' </summary>
    Public Function GetEmployeeTimeOffDataTableForCSVExport(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudEmployeeTimeOffId As String = "", _
  Optional ByVal gudTimeOffTypeId As String = "", Optional ByVal dtStartDate As Date = #1/1/1900#, _
  Optional ByVal dtEndDate As Date = #1/1/1900#, Optional ByVal intDayOff As Integer = Nothing, _
  Optional ByVal dcHoursOff As Decimal = Nothing, Optional ByVal strDescription As String = "", _
  Optional ByVal gudEmployeeId As String = "", Optional ByVal gudStatusId As String = "", _
  Optional ByVal dtStatusChangeDate As Date = #1/1/1900#, Optional ByVal dtCreationDate As Date = #1/1/1900#, _
  Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As Date = #1/1/1900#, _
  Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", _
  Optional ByVal dtSubmittedDate As Date = #1/1/1900#, _
  Optional ByVal gudTimeOffPolicyId As String = "", Optional ByVal gudProjectId As String = "", _
  Optional ByVal strTimeOffType As String = "", Optional ByVal strEmployee As String = "", _
  Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "", _
  Optional ByVal strTimeOffPolicy As String = "", Optional ByVal strProject As String = "", _
  Optional ByVal strfield() As String = Nothing, Optional ByVal strJoin() As String = Nothing) As DataTable

        Dim dtReturn As DataTable
        Dim strSQL As String = " SELECT "
        Dim strTableName As String = objBaseRecordObject.GetTableName()
        Dim strCriteria As String = ""

        'Fields 
        Dim index As Integer

        ' As in the first method, a missing column list selects every column of the main table.
        If strfield Is Nothing Then
            strSQL = strSQL + " * FROM " + objBaseRecordObject.GetTableName()
        Else
            index = 0
            For Each field In strfield
                ' The last column is followed by FROM, the earlier ones by ", ".
                If index = (Enumerable.Count(strfield) - 1) Then
                    strSQL = strSQL + field & " FROM " & objBaseRecordObject.GetTableName()
                Else
                    strSQL = strSQL + field & ", "
                End If
                index = index + 1
            Next
        End If

        'Join
        If strJoin IsNot Nothing Then
            ' Join clauses are added in array order before any WHERE text.
            For Each join As String In strJoin
                strSQL = strSQL + " " & join
            Next
        End If

        ' The rule for " and " is the same: no connector before the first condition, one before
        ' each later condition.
        If (gudEmployeeTimeOffId.Length > 0) Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".EmployeeTimeOffId = '" + SqlEscape(gudEmployeeTimeOffId) + "'"
        End If

        If (gudTimeOffTypeId.Length > 0) Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".TimeOffTypeId = '" + SqlEscape(gudTimeOffTypeId) + "'"
        End If

        If (dtStartDate <> #1/1/1900#) Then
            ' This is a lower bound: rows starting on or after dtStartDate. Leaving the date at
            ' #1/1/1900# leaves this side open.
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".StartDate >= '" & Utilities.SqlDate(dtStartDate) & "'"
        End If

        If (dtEndDate <> #1/1/1900#) Then
            ' This is an upper bound on EndDate only, so with both bounds a row must lie wholly
            ' inside the span.
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".EndDate <= '" & Utilities.SqlDate(dtEndDate) & "'"
        End If

        ' As above, zero or a negative count adds no filter.
        If (intDayOff > 0) Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".DayOff = " & intDayOff & ""
        End If

        If (dcHoursOff > 0) Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".HoursOff = " & Utilities.SqlNumber(dcHoursOff) & ""
        End If

        If (strDescription.Length > 0) Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".Description like '%" + SqlEscape(strDescription) + "%'"
        End If

        If (gudEmployeeId.Length > 0) Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".EmployeeId = '" + SqlEscape(gudEmployeeId) + "'"
        End If

        If (gudStatusId.Length > 0) Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".StatusId = '" + SqlEscape(gudStatusId) + "'"
        End If

        If (dtStatusChangeDate <> #1/1/1900#) Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If

        If (dtCreationDate <> #1/1/1900#) Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If

        If (gudCreatedById.Length > 0) Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".CreatedById = '" + SqlEscape(gudCreatedById) + "'"
        End If

        If (dtModificationDate <> #1/1/1900#) Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If

        If (gudModifyById.Length > 0) Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".ModifyById = '" + SqlEscape(gudModifyById) + "'"
        End If

        If (gudAccountId.Length > 0) Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".AccountId = '" + SqlEscape(gudAccountId) + "'"
        End If

        If (dtSubmittedDate <> #1/1/1900#) Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".SubmittedDate = '" & Utilities.SqlDate(dtSubmittedDate) & "'"
        End If

        If (gudTimeOffPolicyId.Length > 0) Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".TimeOffPolicyId = '" + SqlEscape(gudTimeOffPolicyId) + "'"
        End If

        If (gudProjectId.Length > 0) Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".ProjectId = '" + SqlEscape(gudProjectId) + "'"
        End If

        If (strTimeOffType.Length > 0) Then
            ' The name filters work the same way as in the first method, as IN subqueries with
            ' contains matches.
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".TimeOffTypeId in (Select TimeOffTypeId from tblTimeOffType where Name like '%" + SqlEscape(strTimeOffType) + "%')"
        End If

        If (strEmployee.Length > 0) Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".EmployeeId in (Select EmployeeId from tblEmployee where FirstName + ' ' + LastName like '%" + SqlEscape(strEmployee) + "%')"
        End If

        If (strStatus.Length > 0) Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".StatusId in (Select StatusId from tblStatus where Name like '%" + SqlEscape(strStatus) + "%')"
        End If

        If (strAccount.Length > 0) Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".AccountId in (Select AccountId from tblAccount where Name like '%" + SqlEscape(strAccount) + "%')"
        End If

        If (strTimeOffPolicy.Length > 0) Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".TimeOffPolicyId in (Select TimeOffPolicyId from tblTimeOffPolicy where Name like '%" + SqlEscape(strTimeOffPolicy) + "%')"
        End If

        If (strProject.Length > 0) Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".ProjectId in (Select ProjectId from tblProject where ProjectName like '%" + SqlEscape(strProject) + "%')"
        End If

        ' The default exclusion applies here too and is joined like any other condition.
        If bWithOutDelete Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria + " " + strTableName + ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If

        ' Without any condition, the SQL ends after FROM and the joins.
        strSQL = strSQL + IIf(strCriteria = "", "", " where") + strCriteria
        strSQL = strSQL + " ORDER BY " + strTableName + ".CreationDate "


        ' The export receives the same DataTable shape a caller's strfield and strJoin would give
        ' the first method.
        dtReturn = BaseTable.GetDataSet(strSQL).Tables(0)
        Return dtReturn
    End Function


    ''' <summary>
    ''' This method always selects every column of the single table, with no joins. Its result comes
    ''' from the inherited Search as an ArrayList. It adds the strIsTimesheet filter, which the
    ''' other two lack, and otherwise uses exact-date matching like GetEmployeeTimeOffDataTable.
    ''' </summary>
    Public Function GetEmployeeTimeOffs(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudEmployeeTimeOffId As String = "", _
    Optional ByVal gudTimeOffTypeId As String = "", Optional ByVal dtStartDate As Date = #1/1/1900#, _
    Optional ByVal dtEndDate As Date = #1/1/1900#, Optional ByVal intDayOff As Integer = Nothing, _
    Optional ByVal dcHoursOff As Decimal = Nothing, Optional ByVal strDescription As String = "", _
    Optional ByVal gudEmployeeId As String = "", Optional ByVal gudStatusId As String = "", _
    Optional ByVal dtStatusChangeDate As Date = #1/1/1900#, Optional ByVal dtCreationDate As Date = #1/1/1900#, _
    Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As Date = #1/1/1900#, _
    Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", _
    Optional ByVal dtSubmittedDate As Date = #1/1/1900#, _
    Optional ByVal gudTimeOffPolicyId As String = "", Optional ByVal gudProjectId As String = "", _
    Optional ByVal strTimeOffType As String = "", Optional ByVal strEmployee As String = "", _
    Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "", _
    Optional ByVal strTimeOffPolicy As String = "", Optional ByVal strProject As String = "", Optional ByVal strIsTimesheet As String = "") As ArrayList
        ' The table name is read twice, once here for FROM and once for qualifying the conditions.
        Dim strSQL As String = " SELECT * FROM " + objBaseRecordObject.GetTableName()
        Dim strTableName As String = objBaseRecordObject.GetTableName()
        Dim strCriteria As String = ""


        ' Conditions are appended in the same order and with the same " and " rule as in the
        ' DataTable methods.
        If (gudEmployeeTimeOffId.Length > 0) Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".EmployeeTimeOffId = '" + SqlEscape(gudEmployeeTimeOffId) + "'"
        End If

        If (gudTimeOffTypeId.Length > 0) Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".TimeOffTypeId = '" + SqlEscape(gudTimeOffTypeId) + "'"
        End If

        If (dtStartDate <> #1/1/1900#) Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".StartDate = '" & Utilities.SqlDate(dtStartDate) & "'"
        End If

        If (dtEndDate <> #1/1/1900#) Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".EndDate = '" & Utilities.SqlDate(dtEndDate) & "'"
        End If

        If (intDayOff > 0) Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".DayOff = " & intDayOff & ""
        End If

        If (dcHoursOff > 0) Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".HoursOff = " & Utilities.SqlNumber(dcHoursOff) & ""
        End If

        If (strDescription.Length > 0) Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".Description like '%" + SqlEscape(strDescription) + "%'"
        End If

        If (gudEmployeeId.Length > 0) Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".EmployeeId = '" + SqlEscape(gudEmployeeId) + "'"
        End If

        ' IsTimesheet is compared as quoted text, so the caller passes the value as text, such as
        ' "1". DeleteEmployeeTimeOffTime compares the same column with an unquoted 1.
        If (strIsTimesheet.Length > 0) Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".IsTimesheet = '" + SqlEscape(strIsTimesheet) + "'"
        End If

        If (gudStatusId.Length > 0) Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".StatusId = '" + SqlEscape(gudStatusId) + "'"
        End If

        If (dtStatusChangeDate <> #1/1/1900#) Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If

        If (dtCreationDate <> #1/1/1900#) Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If

        If (gudCreatedById.Length > 0) Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".CreatedById = '" + SqlEscape(gudCreatedById) + "'"
        End If

        If (dtModificationDate <> #1/1/1900#) Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If

        If (gudModifyById.Length > 0) Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".ModifyById = '" + SqlEscape(gudModifyById) + "'"
        End If

        If (gudAccountId.Length > 0) Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".AccountId = '" + SqlEscape(gudAccountId) + "'"
        End If

        If (dtSubmittedDate <> #1/1/1900#) Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".SubmittedDate = '" & Utilities.SqlDate(dtSubmittedDate) & "'"
        End If

        If (gudTimeOffPolicyId.Length > 0) Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".TimeOffPolicyId = '" + SqlEscape(gudTimeOffPolicyId) + "'"
        End If

        If (gudProjectId.Length > 0) Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".ProjectId = '" + SqlEscape(gudProjectId) + "'"
        End If

        If (strTimeOffType.Length > 0) Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".TimeOffTypeId in (Select TimeOffTypeId from tblTimeOffType where Name like '%" + SqlEscape(strTimeOffType) + "%')"
        End If

        If (strEmployee.Length > 0) Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".EmployeeId in (Select EmployeeId from tblEmployee where FirstName + ' ' + LastName like '%" + SqlEscape(strEmployee) + "%')"
        End If

        If (strStatus.Length > 0) Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".StatusId in (Select StatusId from tblStatus where Name like '%" + SqlEscape(strStatus) + "%')"
        End If

        If (strAccount.Length > 0) Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".AccountId in (Select AccountId from tblAccount where Name like '%" + SqlEscape(strAccount) + "%')"
        End If

        If (strTimeOffPolicy.Length > 0) Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".TimeOffPolicyId in (Select TimeOffPolicyId from tblTimeOffPolicy where Name like '%" + SqlEscape(strTimeOffPolicy) + "%')"
        End If

        If (strProject.Length > 0) Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".ProjectId in (Select ProjectId from tblProject where ProjectName like '%" + SqlEscape(strProject) + "%')"
        End If

        ' The default exclusion is appended last, as in the other query methods.
        If bWithOutDelete Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria = strCriteria + " " + strTableName + ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If

        ' The spacing works as in the other methods: " where" followed by conditions that each
        ' begin with a space.
        strSQL = strSQL + IIf(strCriteria = "", "", " where") + strCriteria
        strSQL = strSQL + " ORDER BY " + strTableName + ".CreationDate "

        ' The finished SQL is passed to Search; how rows become list items is decided there.
        Return Search(strSQL)

    End Function

    ''' <summary>
    ''' Auditing runs only when the record's EmployeeTimeOffId is not the all-zero GUID. In that
    ''' case the stored copy is loaded, eleven properties are compared, and each difference becomes
    ''' a TimeOffAudit. Each audit holds a field label, the new and old text, ModifyById and the
    ''' current time, and is saved through a TimeOffAudits instance with False as its second
    ''' argument. Every audit is written before the record itself reaches MyBase.Save.
    ''' </summary>
    Public Overrides Function Save(ByRef objSave As BaseRecord, Optional bIsReturnObjectRequired As Boolean = True, Optional bIsGuidPK As Boolean = True) As Object
        Dim objEmployeeTimeOff As New EmployeeTimeOff()
        Dim objEmployeeTimeOffOld As New EmployeeTimeOff()
        Dim objTimeOffAuditList As New TimeOffAudits()
        ' objSave is assigned to an EmployeeTimeOff variable, so a BaseRecord of another type
        ' fails here at run time.
        objEmployeeTimeOff = objSave

        If objEmployeeTimeOff.EmployeeTimeOffId.ToString <> "00000000-0000-0000-0000-000000000000" Then
            ' Old values come from a fresh MyBase.GetById on the same id, so the comparison is
            ' against what is stored at save time, not against any copy the caller holds.
            objEmployeeTimeOffOld = MyBase.GetById(objEmployeeTimeOff.EmployeeTimeOffId.ToString())
            Dim objTimeOffAudits As TimeOffAudit
            Dim objTimeOffAudit As BaseRecord

            ' The entry records names through each record's Employee.FullName, not the ids, so
            ' both the new and the stored employee must resolve to an Employee object for this
            ' branch.
            If (objEmployeeTimeOff.EmployeeId <> objEmployeeTimeOffOld.EmployeeId) Then
                objTimeOffAudits = New TimeOffAudit()
                objTimeOffAudits.TimeOffId = objEmployeeTimeOff.EmployeeTimeOffId
                objTimeOffAudits.AccountId = objEmployeeTimeOff.AccountId
                objTimeOffAudits.FieldName = "Employee Id"
                objTimeOffAudits.NewValue = objEmployeeTimeOff.Employee.FullName
                objTimeOffAudits.OldValue = objEmployeeTimeOffOld.Employee.FullName
                objTimeOffAudits.UpdateById = objEmployeeTimeOff.ModifyById
                objTimeOffAudits.UpdateDate = Now
                objTimeOffAudit = objTimeOffAudits
                objTimeOffAuditList.Save(objTimeOffAudit, False)
                objTimeOffAudits = objTimeOffAudit
                objTimeOffAudits = Nothing
            End If

            ' Dates are logged through ToShortDateString, which follows the current culture. The
            ' comparison includes the time of day, so two values on the same day but at different
            ' times produce an entry whose old and new text look identical.
            If (objEmployeeTimeOff.StartDate <> objEmployeeTimeOffOld.StartDate) Then
                objTimeOffAudits = New TimeOffAudit()
                objTimeOffAudits.TimeOffId = objEmployeeTimeOff.EmployeeTimeOffId
                objTimeOffAudits.AccountId = objEmployeeTimeOff.AccountId
                objTimeOffAudits.FieldName = "Start Date"
                objTimeOffAudits.NewValue = objEmployeeTimeOff.StartDate.ToShortDateString
                objTimeOffAudits.OldValue = objEmployeeTimeOffOld.StartDate.ToShortDateString
                objTimeOffAudits.UpdateById = objEmployeeTimeOff.ModifyById
                objTimeOffAudits.UpdateDate = Now
                objTimeOffAudit = objTimeOffAudits
                objTimeOffAuditList.Save(objTimeOffAudit, False)
                objTimeOffAudits = objTimeOffAudit
                objTimeOffAudits = Nothing
            End If

            If (objEmployeeTimeOff.EndDate <> objEmployeeTimeOffOld.EndDate) Then
                objTimeOffAudits = New TimeOffAudit()
                objTimeOffAudits.TimeOffId = objEmployeeTimeOff.EmployeeTimeOffId
                objTimeOffAudits.AccountId = objEmployeeTimeOff.AccountId
                objTimeOffAudits.FieldName = "End Date"
                objTimeOffAudits.NewValue = objEmployeeTimeOff.EndDate.ToShortDateString
                objTimeOffAudits.OldValue = objEmployeeTimeOffOld.EndDate.ToShortDateString
                objTimeOffAudits.UpdateById = objEmployeeTimeOff.ModifyById
                objTimeOffAudits.UpdateDate = Now
                objTimeOffAudit = objTimeOffAudits
                objTimeOffAuditList.Save(objTimeOffAudit, False)
                objTimeOffAudits = objTimeOffAudit
                objTimeOffAudits = Nothing
            End If

            ' DayOff and HoursOff are logged as ToString text of their numeric values.
            If (objEmployeeTimeOff.DayOff <> objEmployeeTimeOffOld.DayOff) Then
                objTimeOffAudits = New TimeOffAudit()
                objTimeOffAudits.TimeOffId = objEmployeeTimeOff.EmployeeTimeOffId
                objTimeOffAudits.AccountId = objEmployeeTimeOff.AccountId
                objTimeOffAudits.FieldName = "Day Off"
                objTimeOffAudits.NewValue = objEmployeeTimeOff.DayOff.ToString
                objTimeOffAudits.OldValue = objEmployeeTimeOffOld.DayOff.ToString
                objTimeOffAudits.UpdateById = objEmployeeTimeOff.ModifyById
                objTimeOffAudits.UpdateDate = Now
                objTimeOffAudit = objTimeOffAudits
                objTimeOffAuditList.Save(objTimeOffAudit, False)
                objTimeOffAudits = objTimeOffAudit
                objTimeOffAudits = Nothing
            End If

            ' Description is compared as a value, and both sides are converted with ToString for
            ' the entry.
            If (objEmployeeTimeOff.Description <> objEmployeeTimeOffOld.Description) Then
                objTimeOffAudits = New TimeOffAudit()
                objTimeOffAudits.TimeOffId = objEmployeeTimeOff.EmployeeTimeOffId
                objTimeOffAudits.AccountId = objEmployeeTimeOff.AccountId
                objTimeOffAudits.FieldName = "Description"
                objTimeOffAudits.NewValue = objEmployeeTimeOff.Description.ToString
                objTimeOffAudits.OldValue = objEmployeeTimeOffOld.Description.ToString
                objTimeOffAudits.UpdateById = objEmployeeTimeOff.ModifyById
                objTimeOffAudits.UpdateDate = Now
                objTimeOffAudit = objTimeOffAudits
                objTimeOffAuditList.Save(objTimeOffAudit, False)
                objTimeOffAudits = objTimeOffAudit
                objTimeOffAudits = Nothing
            End If

            ' HoursOff is compared exactly, so 7.5 against 7.50 as Decimal values counts as no
            ' change.
            If (objEmployeeTimeOff.HoursOff <> objEmployeeTimeOffOld.HoursOff) Then
                objTimeOffAudits = New TimeOffAudit()
                objTimeOffAudits.TimeOffId = objEmployeeTimeOff.EmployeeTimeOffId
                objTimeOffAudits.AccountId = objEmployeeTimeOff.AccountId
                objTimeOffAudits.FieldName = "Hours Off"
                objTimeOffAudits.NewValue = objEmployeeTimeOff.HoursOff.ToString
                objTimeOffAudits.OldValue = objEmployeeTimeOffOld.HoursOff.ToString
                objTimeOffAudits.UpdateById = objEmployeeTimeOff.ModifyById
                objTimeOffAudits.UpdateDate = Now
                objTimeOffAudit = objTimeOffAudits
                objTimeOffAuditList.Save(objTimeOffAudit, False)
                objTimeOffAudits = objTimeOffAudit
                objTimeOffAudits = Nothing
            End If

            ' Changes to project, type and policy record the id text, unlike the employee and
            ' status entries, which record names.
            If (objEmployeeTimeOff.ProjectId <> objEmployeeTimeOffOld.ProjectId) Then
                objTimeOffAudits = New TimeOffAudit()
                objTimeOffAudits.TimeOffId = objEmployeeTimeOff.EmployeeTimeOffId
                objTimeOffAudits.AccountId = objEmployeeTimeOff.AccountId
                objTimeOffAudits.FieldName = "Project Id"
                objTimeOffAudits.NewValue = objEmployeeTimeOff.ProjectId.ToString
                objTimeOffAudits.OldValue = objEmployeeTimeOffOld.ProjectId.ToString
                objTimeOffAudits.UpdateById = objEmployeeTimeOff.ModifyById
                objTimeOffAudits.UpdateDate = Now
                objTimeOffAudit = objTimeOffAudits
                objTimeOffAuditList.Save(objTimeOffAudit, False)
                objTimeOffAudits = objTimeOffAudit
                objTimeOffAudits = Nothing
            End If

            ' SubmittedDate is compared and logged the same way as StartDate and EndDate.
            If (objEmployeeTimeOff.SubmittedDate <> objEmployeeTimeOffOld.SubmittedDate) Then
                objTimeOffAudits = New TimeOffAudit()
                objTimeOffAudits.TimeOffId = objEmployeeTimeOff.EmployeeTimeOffId
                objTimeOffAudits.AccountId = objEmployeeTimeOff.AccountId
                objTimeOffAudits.FieldName = "Submitted Date"
                objTimeOffAudits.NewValue = objEmployeeTimeOff.SubmittedDate.ToShortDateString
                objTimeOffAudits.OldValue = objEmployeeTimeOffOld.SubmittedDate.ToShortDateString
                objTimeOffAudits.UpdateById = objEmployeeTimeOff.ModifyById
                objTimeOffAudits.UpdateDate = Now
                objTimeOffAudit = objTimeOffAudits
                objTimeOffAuditList.Save(objTimeOffAudit, False)
                objTimeOffAudits = objTimeOffAudit
                objTimeOffAudits = Nothing
            End If

            If (objEmployeeTimeOff.TimeOffTypeId <> objEmployeeTimeOffOld.TimeOffTypeId) Then
                objTimeOffAudits = New TimeOffAudit()
                objTimeOffAudits.TimeOffId = objEmployeeTimeOff.EmployeeTimeOffId
                objTimeOffAudits.AccountId = objEmployeeTimeOff.AccountId
                objTimeOffAudits.FieldName = "TimeOffType Id"
                objTimeOffAudits.NewValue = objEmployeeTimeOff.TimeOffTypeId.ToString
                objTimeOffAudits.OldValue = objEmployeeTimeOffOld.TimeOffTypeId.ToString
                objTimeOffAudits.UpdateById = objEmployeeTimeOff.ModifyById
                objTimeOffAudits.UpdateDate = Now
                objTimeOffAudit = objTimeOffAudits
                objTimeOffAuditList.Save(objTimeOffAudit, False)
                objTimeOffAudits = objTimeOffAudit
                objTimeOffAudits = Nothing
            End If

            ' Policy changes are logged under the label "TimeOffPolicy Id".
            If (objEmployeeTimeOff.TimeOffPolicyId <> objEmployeeTimeOffOld.TimeOffPolicyId) Then
                objTimeOffAudits = New TimeOffAudit()
                objTimeOffAudits.TimeOffId = objEmployeeTimeOff.EmployeeTimeOffId
                objTimeOffAudits.AccountId = objEmployeeTimeOff.AccountId
                objTimeOffAudits.FieldName = "TimeOffPolicy Id"
                objTimeOffAudits.NewValue = objEmployeeTimeOff.TimeOffPolicyId.ToString
                objTimeOffAudits.OldValue = objEmployeeTimeOffOld.TimeOffPolicyId.ToString
                objTimeOffAudits.UpdateById = objEmployeeTimeOff.ModifyById
                objTimeOffAudits.UpdateDate = Now
                objTimeOffAudit = objTimeOffAudits
                objTimeOffAuditList.Save(objTimeOffAudit, False)
                objTimeOffAudits = objTimeOffAudit
                objTimeOffAudits = Nothing
            End If

            ' A status change writes two entries: Status with both Status.Name values, and Status
            ' Change Date with both dates. Both are written only when the stored StatusId is not
            ' the all-zero GUID; otherwise the change goes unlogged.
            If (objEmployeeTimeOff.StatusId <> objEmployeeTimeOffOld.StatusId) Then
                If (objEmployeeTimeOffOld.StatusId.ToString <> "00000000-0000-0000-0000-000000000000") Then
                    objTimeOffAudits = New TimeOffAudit()
                    objTimeOffAudits.TimeOffId = objEmployeeTimeOff.EmployeeTimeOffId
                    objTimeOffAudits.AccountId = objEmployeeTimeOff.AccountId
                    objTimeOffAudits.FieldName = "Status"
                    objTimeOffAudits.NewValue = objEmployeeTimeOff.Status.Name
                    objTimeOffAudits.OldValue = objEmployeeTimeOffOld.Status.Name
                    objTimeOffAudits.UpdateById = objEmployeeTimeOff.ModifyById
                    objTimeOffAudits.UpdateDate = Now
                    objTimeOffAudit = objTimeOffAudits
                    objTimeOffAuditList.Save(objTimeOffAudit, False)
                    objTimeOffAudits = objTimeOffAudit
                    objTimeOffAudits = Nothing

                    ' StatusChangeDate is audited only inside this status branch, so a change to
                    ' that date alone produces no entry.
                    objTimeOffAudits = New TimeOffAudit()
                    objTimeOffAudits.TimeOffId = objEmployeeTimeOff.EmployeeTimeOffId
                    objTimeOffAudits.AccountId = objEmployeeTimeOff.AccountId
                    objTimeOffAudits.FieldName = "Status Change Date"
                    objTimeOffAudits.NewValue = objEmployeeTimeOff.StatusChangeDate
                    objTimeOffAudits.OldValue = objEmployeeTimeOffOld.StatusChangeDate
                    objTimeOffAudits.UpdateById = objEmployeeTimeOff.ModifyById
                    objTimeOffAudits.UpdateDate = Now
                    objTimeOffAudit = objTimeOffAudits
                    objTimeOffAuditList.Save(objTimeOffAudit, False)
                    objTimeOffAudits = objTimeOffAudit
                    objTimeOffAudits = Nothing
                End If
            End If

        End If

        ' The caller's bIsReturnObjectRequired and bIsGuidPK are passed through, and the base
        ' Save's return value is assigned to objEmployeeTimeOff and returned.
        objEmployeeTimeOff = MyBase.Save(objEmployeeTimeOff, bIsReturnObjectRequired, bIsGuidPK)
        Return objEmployeeTimeOff

    End Function

    ''' <summary>
    ''' This method deletes one employee's time-off rows for a single day and returns the hours
    ''' those rows held. It touches only rows whose StartDate and EndDate both equal dtDate and
    ''' whose IsTimesheet is 1, so multi-day entries that cover the date are kept.
    ''' </summary>
    Public Function DeleteEmployeeTimeOffTime(ByVal strEmployeeId As String, ByVal dtDate As Date) As Decimal

        Dim intSumTimeOff As Decimal = 0

        ' get sum of hoursoff to update
        Dim strSQL As String = ""
        ' isnull(sum(...),0) makes the query return one row even when nothing matches, so Rows(0)
        ' below always exists. Two matching rows of 3 and 4.5 hours give 7.5. The table name is
        ' written literally here.
        strSQL = "Select isnull(sum(HoursOff),0) as SunHoursOff from tblEmployeeTimeOff where EmployeeId ='" + SqlEscape(strEmployeeId) + "' and StartDate = '" & Utilities.SqlDate(dtDate) & "' and EndDate = '" & Utilities.SqlDate(dtDate) & "' and IsTimesheet =1"
        ' The Object value is converted to Decimal implicitly, and the column name read must match
        ' the alias in the SELECT.
        intSumTimeOff = BaseTable.GetDataSet(strSQL).Tables(0).Rows(0).Item("SunHoursOff")

        ' The delete uses the same conditions as the sum. The sum has to be read first because
        ' afterwards the rows are gone and it would read 0.
        strSQL = "Delete from tblEmployeeTimeOff where EmployeeId ='" + SqlEscape(strEmployeeId) + "' and StartDate = '" & Utilities.SqlDate(dtDate) & "' and EndDate = '" & Utilities.SqlDate(dtDate) & "' and IsTimesheet =1"
        ExecuteSQL(strSQL)

        ' The result is 0 when no row matched, and in that case the delete removed nothing.
        Return intSumTimeOff
    End Function

    ''' <summary>
    ''' Doubles each single quote so a value can sit inside '...' literals: it's becomes it''s. Only
    ''' quotes change; LIKE wildcards and every other character pass through.
    ''' </summary>
    Private Function SqlEscape(ByVal strValue As String) As String
        Return Replace(strValue, "'", "''")
    End Function

#End Region

End Class
