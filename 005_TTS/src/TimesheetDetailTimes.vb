''' <summary>
''' Builds SQL queries against the time-entry table for TimesheetDetailTime records, and wraps the
''' base Save with per-field audit rows and a monthly per-day hours summary. The two search methods
''' add one WHERE fragment for each filter argument that holds a non-default value, join the
''' fragments with "and", and pass the text to the base class's GetDataSet or Search. Save first
''' compares the incoming record with the stored copy fetched by id and writes one
''' TimesheetDetailAudit for each changed field. It then moves hour changes into an
''' EmployeeTimesheetSubmission through SaveEmployeeTimesheetSubmission,
''' AddEmployeeTimesheetSubmissionHours and SetEmployeeTimesheetSubmissionDate. Only after that does
''' it call the base Save, so the audit rows and the summary are written before the entry itself.
''' </summary>
Public Class TimesheetDetailTimes
    Inherits BaseTable
    ''' <summary>
    ''' Create an instance of TimesheetDetailTimes with TimesheetDetailTime as BaseRecord object
    ''' </summary>
    Public Sub New()
        ' Every query in this class takes its table name from objBaseRecordObject.GetTableName()
        ' instead of a literal. The only exception is GetTimesheetDetailTimesUsingEmpId, which
        ' names its tables directly.
        MyBase.New(New TimesheetDetailTime)
    End Sub

    ''' <summary>
    ''' Doubles each single quote so that a value stays inside the quoted SQL literal it is placed
    ''' in. For example, O'Neil becomes O''Neil. Percent and underscore are left as they are, so
    ''' inside the LIKE filters they still act as wildcards.
    ''' </summary>
    Private Shared Function SqlEncode(ByVal strValue As String) As String
        Return Replace(strValue, "'", "''")
    End Function

    ''' <summary>
    ''' Returns the first table of the data set for a SELECT built from the arguments. A string
    ''' filter is skipped when it is empty. A Decimal filter is skipped unless it is above zero, so
    ''' an omitted Decimal, which is 0, adds nothing, and a filter for exactly zero or negative
    ''' hours is not possible. A Date filter is skipped when it equals Nothing, which is
    ''' Date.MinValue. Passing Nothing for a string argument, instead of leaving it out, throws at
    ''' its .Length check.
    ''' </summary>
    Public Function GetTimesheetDetailTimeDataTable(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudTimesheetDetailTimeId As String = "", Optional ByVal gudTimesheetDetailId As String = "", Optional ByVal dcTimeHours As Decimal = Nothing, Optional ByVal strDescription As String = "", Optional ByVal gudAbsenceTypeId As String = "", Optional ByVal dtTimesheetDate As Date = Nothing, Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As Date = Nothing, Optional ByVal dtCreationDate As Date = Nothing, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As Date = Nothing, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strTimesheetDetail As String = "", Optional ByVal strAbsenceType As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "", Optional ByVal strfield() As String = Nothing, Optional ByVal strJoin() As String = Nothing, Optional ByVal dcEmployeeCost As Decimal = Nothing, Optional ByVal dcBillingCost As Decimal = Nothing) As DataTable
        'Declaration
        Dim strSQL As String = " SELECT "
        ' Collects the filter fragments. Each fragment starts with a space, and every fragment
        ' after the first is also preceded by " and ". Because the fragments already carry their
        ' leading space, the " where" added later needs no trailing space.
        Dim strWhere As String = ""

        'Select
        Dim i As Integer
        ' With no column list, every column of the table is selected.
        If strfield Is Nothing Then
            strSQL &= " * FROM " & objBaseRecordObject.GetTableName()
        Else
            ' i counts the columns so that the last one gets " FROM <table>" instead of a trailing
            ' comma. For example, {"A", "B"} gives " SELECT A, B FROM <table>". strfield must hold
            ' at least one entry, because an empty array never reaches the branch that appends
            ' FROM.
            i = 0
            For Each sField As String In strfield
                If i = strfield.Count - 1 Then
                    strSQL &= sField & " FROM " & objBaseRecordObject.GetTableName()
                Else
                    strSQL = strSQL & sField & ", "
                End If
                i += 1
            Next
        End If
        ' Join clauses are inserted verbatim, each after one space, between FROM and WHERE.
        ' Columns they bring in can therefore be named in strfield, while the filters below always
        ' qualify their columns with this table's name.
        If strJoin IsNot Nothing Then
            For Each sJoin As String In strJoin
                strSQL = strSQL & " " & sJoin
            Next
        End If
        'Filter
        If gudTimesheetDetailTimeId.Length > 0 Then
            ' This filter shape repeats for each argument: for instance,
            ' "<table>.TimesheetDetailTimeId = 'value'", prefixed by " and " when a fragment
            ' already exists. The filters are listed in a different order from
            ' GetTimesheetDetailTimes, but only the order of the WHERE text changes, not the rows
            ' returned.
            strWhere &= IIf(strWhere = "", "", " and ") & " " & objBaseRecordObject.GetTableName() & ".TimesheetDetailTimeId = '" & SqlEncode(gudTimesheetDetailTimeId) & "'"
        End If
        If gudTimesheetDetailId.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & objBaseRecordObject.GetTableName() & ".TimesheetDetailId = '" & SqlEncode(gudTimesheetDetailId) & "'"
        End If
        ' Numeric filters are unquoted and formatted by Utilities.SqlNumber. They compare for
        ' equality, so the stored cost must match the passed value exactly.
        If dcEmployeeCost > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & objBaseRecordObject.GetTableName() & ".EmployeeCost = " & Utilities.SqlNumber(dcEmployeeCost) & ""
        End If
        If dcBillingCost > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & objBaseRecordObject.GetTableName() & ".BillingCost = " & Utilities.SqlNumber(dcBillingCost) & ""
        End If
        If dcTimeHours > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & objBaseRecordObject.GetTableName() & ".TimeHours = " & Utilities.SqlNumber(dcTimeHours) & ""
        End If
        ' Description is a contains match. For example, "meet" becomes LIKE '%meet%' and matches
        ' any description containing that text.
        If strDescription.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & objBaseRecordObject.GetTableName() & ".Description like '%" & SqlEncode(strDescription) & "%'"
        End If
        If gudAbsenceTypeId.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & objBaseRecordObject.GetTableName() & ".AbsenceTypeId = '" & SqlEncode(gudAbsenceTypeId) & "'"
        End If
        ' Only Date.MinValue counts as "not set" here. GetTimesheetDetailTimes also skips a second
        ' fixed date literal, so the same Date can filter in one method and be ignored in the
        ' other.
        If dtTimesheetDate <> Nothing Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & objBaseRecordObject.GetTableName() & ".TimesheetDate = '" & Utilities.SqlDate(dtTimesheetDate) & "'"
        End If
        If gudStatusId.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & objBaseRecordObject.GetTableName() & ".StatusId = '" & SqlEncode(gudStatusId) & "'"
        End If
        If dtStatusChangeDate <> Nothing Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & objBaseRecordObject.GetTableName() & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If
        If dtCreationDate <> Nothing Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & objBaseRecordObject.GetTableName() & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If
        If gudCreatedById.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & objBaseRecordObject.GetTableName() & ".CreatedById = '" & SqlEncode(gudCreatedById) & "'"
        End If
        If dtModificationDate <> Nothing Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & objBaseRecordObject.GetTableName() & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If
        If gudModifyById.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & objBaseRecordObject.GetTableName() & ".ModifyById = '" & SqlEncode(gudModifyById) & "'"
        End If
        If gudAccountId.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & objBaseRecordObject.GetTableName() & ".AccountId = '" & SqlEncode(gudAccountId) & "'"
        End If
        If strTimesheetDetail.Length > 0 Then
            ' The name filters match through a subquery on the related table's Name column. They
            ' return entries whose foreign key is in the set of ids whose name contains the text,
            ' so one search text can match several parents.
            strWhere &= IIf(strWhere = "", "", " and ") & " " & objBaseRecordObject.GetTableName() & ".TimesheetDetailId in (Select TimesheetDetailId from tblTimesheetDetail where Name like '%" & SqlEncode(strTimesheetDetail) & "%')"
        End If
        If strAbsenceType.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & objBaseRecordObject.GetTableName() & ".AbsenceTypeId in (Select AbsenceTypeId from tblAbsenceType where Name like '%" & SqlEncode(strAbsenceType) & "%')"
        End If
        If strStatus.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & objBaseRecordObject.GetTableName() & ".StatusId in (Select StatusId from tblStatus where Name like '%" & SqlEncode(strStatus) & "%')"
        End If
        If strAccount.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & objBaseRecordObject.GetTableName() & ".AccountId in (Select AccountId from tblAccount where Name like '%" & SqlEncode(strAccount) & "%')"
        End If
        ' This is on by default and is appended after every other filter. It removes rows whose
        ' StatusId equals the fixed GUID. Passing False returns those rows as well.
        If bWithOutDelete Then
            strWhere &= IIf(strWhere = "", "", " and ") & " "
            strWhere &= objBaseRecordObject.GetTableName() & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If
        ' If no filter produced a fragment, no WHERE keyword is written at all. This can only
        ' happen when bWithOutDelete is False and every other filter is left at its default.
        strSQL &= IIf(strWhere = "", "", " where") & strWhere

        'Order
        strSQL &= " ORDER BY " & objBaseRecordObject.GetTableName() & ".CreationDate "

        ' Only Tables(0) is read. Any further result sets that joined or batched SQL might produce
        ' are ignored.
        GetTimesheetDetailTimeDataTable = GetDataSet(strSQL).Tables(0)
    End Function
    ''' <summary>
    ''' Run query against database that will return result set of ArrayList. The items in arraylist contain the instances of TimesheetDetailTime object
    ''' </summary>
    ''' <returns>ArrayList</returns>
    Public Function GetTimesheetDetailTimes(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudTimesheetDetailTimeId As String = "", Optional ByVal gudTimesheetDetailId As String = "", Optional ByVal dcTimeHours As Decimal = Nothing, Optional ByVal strDescription As String = "", Optional ByVal gudAbsenceTypeId As String = "", Optional ByVal dtTimesheetDate As Date = Nothing, Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As Date = Nothing, Optional ByVal dtCreationDate As Date = Nothing, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As Date = Nothing, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strTimesheetDetail As String = "", Optional ByVal strAbsenceType As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "", Optional ByVal strOrderBy As String = "", Optional ByVal gudTimesheetId As String = "", Optional ByVal bDescriptionNull As Boolean = True, Optional ByVal strProjectId As String = "", Optional ByVal dcEmployeeCost As Decimal = Nothing, Optional ByVal dcBillingCost As Decimal = Nothing) As ArrayList
        'Declaration
        Dim strSQL As String = " SELECT * FROM " & objBaseRecordObject.GetTableName()
        ' Builds the same kind of WHERE list as GetTimesheetDetailTimeDataTable, but always
        ' selects every column, takes no joins, and adds the timesheet, project,
        ' description-present and ORDER BY options.
        Dim strWhere As String = ""

        'Filter
        If gudTimesheetDetailTimeId.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & objBaseRecordObject.GetTableName() & ".TimesheetDetailTimeId = '" & SqlEncode(gudTimesheetDetailTimeId) & "'"
        End If
        If dcEmployeeCost > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & objBaseRecordObject.GetTableName() & ".EmployeeCost = " & Utilities.SqlNumber(dcEmployeeCost) & ""
        End If
        If dcBillingCost > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & objBaseRecordObject.GetTableName() & ".BillingCost = " & Utilities.SqlNumber(dcBillingCost) & ""
        End If
        If gudTimesheetDetailId.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & objBaseRecordObject.GetTableName() & ".TimesheetDetailId = '" & SqlEncode(gudTimesheetDetailId) & "'"
        End If
        If dcTimeHours > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & objBaseRecordObject.GetTableName() & ".TimeHours = " & Utilities.SqlNumber(dcTimeHours) & ""
        End If
        If strDescription.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & objBaseRecordObject.GetTableName() & ".Description like '%" & SqlEncode(strDescription) & "%'"
        End If
        ' This runs when the caller passes False, despite the parameter name. It requires
        ' Description <> ''. In SQL a NULL description also fails this test, so both empty and
        ' NULL descriptions are removed.
        If bDescriptionNull = False Then
            strWhere &= IIf(strWhere = "", "", " and ")
            strWhere &= " " & objBaseRecordObject.GetTableName() & ".Description <> ''"
        End If
        If gudAbsenceTypeId.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & objBaseRecordObject.GetTableName() & ".AbsenceTypeId = '" & SqlEncode(gudAbsenceTypeId) & "'"
        End If
        ' A date filter is skipped when the date is Date.MinValue or equals the fixed date
        ' literal. Callers can pass either value to mean "no date filter".
        If dtTimesheetDate <> Nothing AndAlso dtTimesheetDate <> #1/1/1900# Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & objBaseRecordObject.GetTableName() & ".TimesheetDate = '" & Utilities.SqlDate(dtTimesheetDate) & "'"
        End If
        If gudStatusId.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & objBaseRecordObject.GetTableName() & ".StatusId = '" & SqlEncode(gudStatusId) & "'"
        End If
        If dtStatusChangeDate <> Nothing AndAlso dtStatusChangeDate <> #1/1/1900# Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & objBaseRecordObject.GetTableName() & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If
        If dtCreationDate <> Nothing AndAlso dtCreationDate <> #1/1/1900# Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & objBaseRecordObject.GetTableName() & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If
        If gudCreatedById.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & objBaseRecordObject.GetTableName() & ".CreatedById = '" & SqlEncode(gudCreatedById) & "'"
        End If
        If dtModificationDate <> Nothing AndAlso dtModificationDate <> #1/1/1900# Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & objBaseRecordObject.GetTableName() & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If
        If gudModifyById.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & objBaseRecordObject.GetTableName() & ".ModifyById = '" & SqlEncode(gudModifyById) & "'"
        End If
        If gudAccountId.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & objBaseRecordObject.GetTableName() & ".AccountId = '" & SqlEncode(gudAccountId) & "'"
        End If
        If gudTimesheetId.Length > 0 Then
            ' Restricts results to entries whose parent detail belongs to the given timesheet. The
            ' subquery also drops detail rows carrying the same fixed StatusId that bWithOutDelete
            ' excludes on this table, and it applies that even when bWithOutDelete is False.
            strWhere &= IIf(strWhere = "", "", " and ") & " " & objBaseRecordObject.GetTableName() & ".TimesheetDetailId in (Select TimesheetDetailId from tblTimesheetDetail where TimesheetId = '" & SqlEncode(gudTimesheetId) & "'  and StatusId <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439')"
        End If
        If strTimesheetDetail.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & objBaseRecordObject.GetTableName() & ".TimesheetDetailId in (Select TimesheetDetailId from tblTimesheetDetail where Name like '%" & SqlEncode(strTimesheetDetail) & "%')"
        End If
        If strAbsenceType.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & objBaseRecordObject.GetTableName() & ".AbsenceTypeId in (Select AbsenceTypeId from tblAbsenceType where Name like '%" & SqlEncode(strAbsenceType) & "%')"
        End If
        If strStatus.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & objBaseRecordObject.GetTableName() & ".StatusId in (Select StatusId from tblStatus where Name like '%" & SqlEncode(strStatus) & "%')"
        End If
        If strAccount.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & objBaseRecordObject.GetTableName() & ".AccountId in (Select AccountId from tblAccount where Name like '%" & SqlEncode(strAccount) & "%')"
        End If
        If bWithOutDelete Then
            strWhere &= IIf(strWhere = "", "", " and ") & " "
            strWhere &= objBaseRecordObject.GetTableName() & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If
        ' Unlike the other filters, this one is added after the StatusId exclusion. Like
        ' gudTimesheetId, it reaches the time entries through the ProjectId of their
        ' TimesheetDetail.
        If strProjectId.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & objBaseRecordObject.GetTableName() & ".TimesheetDetailId in (Select TimesheetDetailId from tblTimesheetDetail where ProjectId ='" & SqlEncode(strProjectId) & "')"
        End If
        strSQL &= IIf(strWhere = "", "", " where") & strWhere

        'Order
        If strOrderBy.Length > 0 Then
            ' strOrderBy is appended after "<table>." without encoding. It must therefore be a
            ' column of this table, optionally followed by a direction: for example,
            ' "TimesheetDate DESC" gives "ORDER BY <table>.TimesheetDate DESC". With no value
            ' given, rows are ordered by CreationDate.
            strSQL &= " ORDER BY " & objBaseRecordObject.GetTableName() & "." & strOrderBy
        Else
            strSQL &= " ORDER BY " & objBaseRecordObject.GetTableName() & ".CreationDate "
        End If

        ' Search returns the ArrayList described in the summary above. Unlike the DataTable
        ' variant, the caller gets records rather than rows.
        GetTimesheetDetailTimes = Search(strSQL)
    End Function


    ''' <summary>
    ''' Selects every column of the time-entry rows for one employee on one day. It joins through
    ''' the detail to the timesheet that carries EmployeeId. No StatusId filter and no ORDER BY are
    ''' added, so rows come back in the database's order. Both parameters are ByRef, but neither is
    ''' assigned here.
    ''' </summary>
    Public Function GetTimesheetDetailTimesUsingEmpId(ByRef dd As Date, ByRef empid As String) As ArrayList
        Dim strSQL As String
        ' The employee id is quoted and encoded. The date goes through Utilities.SqlDate and is
        ' compared for equality with TimeSheetDate, so only entries stored with that exact value
        ' match.
        strSQL = " SELECT dbo.tblTimesheetDetailTime.* FROM dbo.tblTimesheetDetailTime INNER JOIN dbo.tblTimesheetDetail ON dbo.tblTimesheetDetailTime.TimesheetDetailId = dbo.tblTimesheetDetail.TimesheetDetailId INNER JOIN    dbo.tblTimesheet ON dbo.tblTimesheetDetail.TimesheetId = dbo.tblTimesheet.TimesheetId where tblTimeSheet.EmployeeId = '" & SqlEncode(empid) & "' " _
                & "AND tblTimeSheetDetailTime.TimeSheetDate = '" & Utilities.SqlDate(dd) & "' "

        GetTimesheetDetailTimesUsingEmpId = Search(strSQL)
    End Function

    ''' <summary>
    ''' Wraps the base Save in three steps. It writes audit rows for a record whose id is not the
    ''' zero GUID, updates the monthly submission hours, and then persists the entry through
    ''' MyBase.Save. It returns whatever MyBase.Save gives back, assigned into a TimesheetDetailTime
    ''' variable.
    ''' </summary>
    Public Overrides Function Save(ByRef objSave As BaseRecord, Optional ByVal bIsReturnObjectRequired As Boolean = True, Optional ByVal bIsGuidPK As Boolean = True) As Object

        ' Stays as a fresh, unsaved instance when the zero-GUID branch is skipped.
        ' SaveEmployeeTimesheetSubmission only reads it in its branches for a non-zero id.
        Dim objTimesheetDetailTimeOld As New TimesheetDetailTime
        Dim objTimesheetDetailTimeNew As New TimesheetDetailTime
        Dim objTimesheetDetailAudits As New TimesheetDetailAudits
        objTimesheetDetailTimeNew = objSave

        ' The id is compared as text. Only records whose id string differs from the zero GUID are
        ' looked up and audited.
        If objTimesheetDetailTimeNew.TimesheetDetailTimeId.ToString() <> "00000000-0000-0000-0000-000000000000" Then
            ' Loads the stored copy by id. Every comparison below measures the incoming values
            ' against this copy. If the record was changed elsewhere since it was read, the audit
            ' and hour deltas follow the current stored state.
            objTimesheetDetailTimeOld = MyBase.GetById(objTimesheetDetailTimeNew.TimesheetDetailTimeId.ToString())

            ' Each block below follows the same pattern for one field. When that field differs
            ' between the new and old record, it fills one TimesheetDetailAudit with the ids, who
            ' changed it and when, the parent detail's project, task and timesheet, and the new
            ' TimeHours as TotalTime, then saves the audit straight away. Several changed fields
            ' in one Save therefore produce several audit rows.
            If objTimesheetDetailTimeNew.Description <> objTimesheetDetailTimeOld.Description Then
                Dim objTimesheetDetailAudit As New TimesheetDetailAudit
                objTimesheetDetailAudit.TimesheetDetailId = objTimesheetDetailTimeNew.TimesheetDetailId
                objTimesheetDetailAudit.AccountId = objTimesheetDetailTimeNew.AccountId
                ' FieldName is prefixed with the entry's new TimesheetDate in short-date form plus
                ' a space. This lets audit rows for different days of the same detail be told
                ' apart.
                objTimesheetDetailAudit.FieldName = objTimesheetDetailTimeNew.TimesheetDate.ToShortDateString() & Space(1) & "Description"
                objTimesheetDetailAudit.NewValue = objTimesheetDetailTimeNew.Description
                objTimesheetDetailAudit.OldValue = objTimesheetDetailTimeOld.Description
                objTimesheetDetailAudit.UpdateById = objTimesheetDetailTimeNew.ModifyById
                objTimesheetDetailAudit.UpdateDate = Now()
                ' Reads ProjectId, TaskId and TimesheetId through the TimesheetDetail navigation
                ' of the new record. That detail must therefore be reachable when any audited
                ' field has changed.
                objTimesheetDetailAudit.ProjectId = objTimesheetDetailTimeNew.TimesheetDetail.ProjectId
                objTimesheetDetailAudit.TaskId = objTimesheetDetailTimeNew.TimesheetDetail.TaskId
                objTimesheetDetailAudit.TotalTime = objTimesheetDetailTimeNew.TimeHours
                objTimesheetDetailAudit.TimesheetId = objTimesheetDetailTimeNew.TimesheetDetail.TimesheetId
                objTimesheetDetailAudits.Save(objTimesheetDetailAudit, False)
                objTimesheetDetailAudit = Nothing
            End If

            ' Both the old and new values are stored as short-date text. The FieldName prefix uses
            ' the new date even for this change.
            If objTimesheetDetailTimeNew.TimesheetDate <> objTimesheetDetailTimeOld.TimesheetDate Then
                Dim objTimesheetDetailAudit As New TimesheetDetailAudit
                objTimesheetDetailAudit.TimesheetDetailId = objTimesheetDetailTimeNew.TimesheetDetailId
                objTimesheetDetailAudit.AccountId = objTimesheetDetailTimeNew.AccountId
                objTimesheetDetailAudit.FieldName = objTimesheetDetailTimeNew.TimesheetDate.ToShortDateString() & Space(1) & "Timesheet Date"
                objTimesheetDetailAudit.NewValue = objTimesheetDetailTimeNew.TimesheetDate.ToShortDateString()
                objTimesheetDetailAudit.OldValue = objTimesheetDetailTimeOld.TimesheetDate.ToShortDateString()
                objTimesheetDetailAudit.UpdateById = objTimesheetDetailTimeNew.ModifyById
                objTimesheetDetailAudit.UpdateDate = Now()
                objTimesheetDetailAudit.ProjectId = objTimesheetDetailTimeNew.TimesheetDetail.ProjectId
                objTimesheetDetailAudit.TaskId = objTimesheetDetailTimeNew.TimesheetDetail.TaskId
                objTimesheetDetailAudit.TotalTime = objTimesheetDetailTimeNew.TimeHours
                objTimesheetDetailAudit.TimesheetId = objTimesheetDetailTimeNew.TimesheetDetail.TimesheetId
                objTimesheetDetailAudits.Save(objTimesheetDetailAudit, False)
                objTimesheetDetailAudit = Nothing
            End If

            If objTimesheetDetailTimeNew.TimeIn <> objTimesheetDetailTimeOld.TimeIn Then
                Dim objTimesheetDetailAudit As New TimesheetDetailAudit
                objTimesheetDetailAudit.TimesheetDetailId = objTimesheetDetailTimeNew.TimesheetDetailId
                objTimesheetDetailAudit.AccountId = objTimesheetDetailTimeNew.AccountId
                objTimesheetDetailAudit.FieldName = objTimesheetDetailTimeNew.TimesheetDate.ToShortDateString() & Space(1) & "Time In"
                ' Time values are stored as hour, colon and zero-padded minute. For example, 9:05
                ' gives "9:05" because minute 5 is at most 9 and gets a leading "0", while 14:30
                ' gives "14:30". The hour itself is not padded.
                objTimesheetDetailAudit.NewValue = objTimesheetDetailTimeNew.TimeIn.Hour & ":" & IIf(objTimesheetDetailTimeNew.TimeIn.Minute > 9, objTimesheetDetailTimeNew.TimeIn.Minute, "0" & objTimesheetDetailTimeNew.TimeIn.Minute)
                objTimesheetDetailAudit.OldValue = objTimesheetDetailTimeOld.TimeIn.Hour & ":" & IIf(objTimesheetDetailTimeOld.TimeIn.Minute > 9, objTimesheetDetailTimeOld.TimeIn.Minute, "0" & objTimesheetDetailTimeOld.TimeIn.Minute)
                objTimesheetDetailAudit.UpdateById = objTimesheetDetailTimeNew.ModifyById
                objTimesheetDetailAudit.UpdateDate = Now()
                objTimesheetDetailAudit.ProjectId = objTimesheetDetailTimeNew.TimesheetDetail.ProjectId
                objTimesheetDetailAudit.TaskId = objTimesheetDetailTimeNew.TimesheetDetail.TaskId
                objTimesheetDetailAudit.TotalTime = objTimesheetDetailTimeNew.TimeHours
                objTimesheetDetailAudit.TimesheetId = objTimesheetDetailTimeNew.TimesheetDetail.TimesheetId
                objTimesheetDetailAudits.Save(objTimesheetDetailAudit, False)
                objTimesheetDetailAudit = Nothing
            End If

            If objTimesheetDetailTimeNew.TimeOut <> objTimesheetDetailTimeOld.TimeOut Then
                Dim objTimesheetDetailAudit As New TimesheetDetailAudit
                objTimesheetDetailAudit.TimesheetDetailId = objTimesheetDetailTimeNew.TimesheetDetailId
                objTimesheetDetailAudit.AccountId = objTimesheetDetailTimeNew.AccountId
                objTimesheetDetailAudit.FieldName = objTimesheetDetailTimeNew.TimesheetDate.ToShortDateString() & Space(1) & "Time Out"
                objTimesheetDetailAudit.NewValue = objTimesheetDetailTimeNew.TimeOut.Hour & ":" & IIf(objTimesheetDetailTimeNew.TimeOut.Minute > 9, objTimesheetDetailTimeNew.TimeOut.Minute, "0" & objTimesheetDetailTimeNew.TimeOut.Minute)
                objTimesheetDetailAudit.OldValue = objTimesheetDetailTimeOld.TimeOut.Hour & ":" & IIf(objTimesheetDetailTimeOld.TimeOut.Minute > 9, objTimesheetDetailTimeOld.TimeOut.Minute, "0" & objTimesheetDetailTimeOld.TimeOut.Minute)
                objTimesheetDetailAudit.UpdateById = objTimesheetDetailTimeNew.ModifyById
                objTimesheetDetailAudit.UpdateDate = Now()
                objTimesheetDetailAudit.ProjectId = objTimesheetDetailTimeNew.TimesheetDetail.ProjectId
                objTimesheetDetailAudit.TaskId = objTimesheetDetailTimeNew.TimesheetDetail.TaskId
                objTimesheetDetailAudit.TotalTime = objTimesheetDetailTimeNew.TimeHours
                objTimesheetDetailAudit.TimesheetId = objTimesheetDetailTimeNew.TimesheetDetail.TimesheetId
                objTimesheetDetailAudits.Save(objTimesheetDetailAudit, False)
                objTimesheetDetailAudit = Nothing
            End If

            ' Old and new TimeHours are written into the audit as they are. Whatever text
            ' conversion the audit's value properties apply decides how they look.
            If objTimesheetDetailTimeNew.TimeHours <> objTimesheetDetailTimeOld.TimeHours Then
                Dim objTimesheetDetailAudit As New TimesheetDetailAudit
                objTimesheetDetailAudit.TimesheetDetailId = objTimesheetDetailTimeNew.TimesheetDetailId
                objTimesheetDetailAudit.AccountId = objTimesheetDetailTimeNew.AccountId
                objTimesheetDetailAudit.FieldName = objTimesheetDetailTimeNew.TimesheetDate.ToShortDateString() & Space(1) & "Time Hours"
                objTimesheetDetailAudit.NewValue = objTimesheetDetailTimeNew.TimeHours
                objTimesheetDetailAudit.OldValue = objTimesheetDetailTimeOld.TimeHours
                objTimesheetDetailAudit.UpdateById = objTimesheetDetailTimeNew.ModifyById
                objTimesheetDetailAudit.UpdateDate = Now()
                objTimesheetDetailAudit.ProjectId = objTimesheetDetailTimeNew.TimesheetDetail.ProjectId
                objTimesheetDetailAudit.TaskId = objTimesheetDetailTimeNew.TimesheetDetail.TaskId
                objTimesheetDetailAudit.TotalTime = objTimesheetDetailTimeNew.TimeHours
                objTimesheetDetailAudit.TimesheetId = objTimesheetDetailTimeNew.TimesheetDetail.TimesheetId
                objTimesheetDetailAudits.Save(objTimesheetDetailAudit, False)
                objTimesheetDetailAudit = Nothing
            End If

            ' Duration is audited separately from TimeHours, so a save that changes both produces
            ' two rows.
            If objTimesheetDetailTimeNew.Duration <> objTimesheetDetailTimeOld.Duration Then
                Dim objTimesheetDetailAudit As New TimesheetDetailAudit
                objTimesheetDetailAudit.TimesheetDetailId = objTimesheetDetailTimeNew.TimesheetDetailId
                objTimesheetDetailAudit.AccountId = objTimesheetDetailTimeNew.AccountId
                objTimesheetDetailAudit.FieldName = objTimesheetDetailTimeNew.TimesheetDate.ToShortDateString() & Space(1) & "Duration"
                objTimesheetDetailAudit.NewValue = objTimesheetDetailTimeNew.Duration
                objTimesheetDetailAudit.OldValue = objTimesheetDetailTimeOld.Duration
                objTimesheetDetailAudit.UpdateById = objTimesheetDetailTimeNew.ModifyById
                objTimesheetDetailAudit.UpdateDate = Now()
                objTimesheetDetailAudit.ProjectId = objTimesheetDetailTimeNew.TimesheetDetail.ProjectId
                objTimesheetDetailAudit.TaskId = objTimesheetDetailTimeNew.TimesheetDetail.TaskId
                objTimesheetDetailAudit.TotalTime = objTimesheetDetailTimeNew.TimeHours
                objTimesheetDetailAudit.TimesheetId = objTimesheetDetailTimeNew.TimesheetDetail.TimesheetId
                objTimesheetDetailAudits.Save(objTimesheetDetailAudit, False)
                objTimesheetDetailAudit = Nothing
            End If

            If objTimesheetDetailTimeNew.PersentageCompleted <> objTimesheetDetailTimeOld.PersentageCompleted Then
                Dim objTimesheetDetailAudit As New TimesheetDetailAudit
                objTimesheetDetailAudit.TimesheetDetailId = objTimesheetDetailTimeNew.TimesheetDetailId
                objTimesheetDetailAudit.AccountId = objTimesheetDetailTimeNew.AccountId
                objTimesheetDetailAudit.FieldName = objTimesheetDetailTimeNew.TimesheetDate.ToShortDateString() & Space(1) & "Persentage Completed"
                objTimesheetDetailAudit.NewValue = objTimesheetDetailTimeNew.PersentageCompleted
                objTimesheetDetailAudit.OldValue = objTimesheetDetailTimeOld.PersentageCompleted
                objTimesheetDetailAudit.UpdateById = objTimesheetDetailTimeNew.ModifyById
                objTimesheetDetailAudit.UpdateDate = Now()
                objTimesheetDetailAudit.ProjectId = objTimesheetDetailTimeNew.TimesheetDetail.ProjectId
                objTimesheetDetailAudit.TaskId = objTimesheetDetailTimeNew.TimesheetDetail.TaskId
                objTimesheetDetailAudit.TotalTime = objTimesheetDetailTimeNew.TimeHours
                objTimesheetDetailAudit.TimesheetId = objTimesheetDetailTimeNew.TimesheetDetail.TimesheetId
                objTimesheetDetailAudits.Save(objTimesheetDetailAudit, False)
                objTimesheetDetailAudit = Nothing
            End If


            ' Latitude, Longitude and GeoLocation use bare field names without the date prefix.
            ' Audit rows for these fields cannot be told apart by day through FieldName.
            If objTimesheetDetailTimeNew.Latitude <> objTimesheetDetailTimeOld.Latitude Then
                Dim objTimesheetDetailAudit As New TimesheetDetailAudit
                objTimesheetDetailAudit.TimesheetDetailId = objTimesheetDetailTimeNew.TimesheetDetailId
                objTimesheetDetailAudit.AccountId = objTimesheetDetailTimeNew.AccountId
                objTimesheetDetailAudit.FieldName = "Latitude"
                objTimesheetDetailAudit.NewValue = objTimesheetDetailTimeNew.Latitude
                objTimesheetDetailAudit.OldValue = objTimesheetDetailTimeOld.Latitude
                objTimesheetDetailAudit.UpdateById = objTimesheetDetailTimeNew.ModifyById
                objTimesheetDetailAudit.UpdateDate = Now()
                objTimesheetDetailAudit.ProjectId = objTimesheetDetailTimeNew.TimesheetDetail.ProjectId
                objTimesheetDetailAudit.TaskId = objTimesheetDetailTimeNew.TimesheetDetail.TaskId
                objTimesheetDetailAudit.TotalTime = objTimesheetDetailTimeNew.TimeHours
                objTimesheetDetailAudit.TimesheetId = objTimesheetDetailTimeNew.TimesheetDetail.TimesheetId
                objTimesheetDetailAudits.Save(objTimesheetDetailAudit, False)
                objTimesheetDetailAudit = Nothing
            End If

            If objTimesheetDetailTimeNew.Longitude <> objTimesheetDetailTimeOld.Longitude Then
                Dim objTimesheetDetailAudit As New TimesheetDetailAudit
                objTimesheetDetailAudit.TimesheetDetailId = objTimesheetDetailTimeNew.TimesheetDetailId
                objTimesheetDetailAudit.AccountId = objTimesheetDetailTimeNew.AccountId
                objTimesheetDetailAudit.FieldName = "Longitude"
                objTimesheetDetailAudit.NewValue = objTimesheetDetailTimeNew.Longitude
                objTimesheetDetailAudit.OldValue = objTimesheetDetailTimeOld.Longitude
                objTimesheetDetailAudit.UpdateById = objTimesheetDetailTimeNew.ModifyById
                objTimesheetDetailAudit.UpdateDate = Now()
                objTimesheetDetailAudit.ProjectId = objTimesheetDetailTimeNew.TimesheetDetail.ProjectId
                objTimesheetDetailAudit.TaskId = objTimesheetDetailTimeNew.TimesheetDetail.TaskId
                objTimesheetDetailAudit.TotalTime = objTimesheetDetailTimeNew.TimeHours
                objTimesheetDetailAudit.TimesheetId = objTimesheetDetailTimeNew.TimesheetDetail.TimesheetId
                objTimesheetDetailAudits.Save(objTimesheetDetailAudit, False)
                objTimesheetDetailAudit = Nothing
            End If

            If objTimesheetDetailTimeNew.GeoLocation <> objTimesheetDetailTimeOld.GeoLocation Then
                Dim objTimesheetDetailAudit As New TimesheetDetailAudit
                objTimesheetDetailAudit.TimesheetDetailId = objTimesheetDetailTimeNew.TimesheetDetailId
                objTimesheetDetailAudit.AccountId = objTimesheetDetailTimeNew.AccountId
                objTimesheetDetailAudit.FieldName = "GeoLocation"
                objTimesheetDetailAudit.NewValue = objTimesheetDetailTimeNew.GeoLocation
                objTimesheetDetailAudit.OldValue = objTimesheetDetailTimeOld.GeoLocation
                objTimesheetDetailAudit.UpdateById = objTimesheetDetailTimeNew.ModifyById
                objTimesheetDetailAudit.UpdateDate = Now()
                objTimesheetDetailAudit.ProjectId = objTimesheetDetailTimeNew.TimesheetDetail.ProjectId
                objTimesheetDetailAudit.TaskId = objTimesheetDetailTimeNew.TimesheetDetail.TaskId
                objTimesheetDetailAudit.TotalTime = objTimesheetDetailTimeNew.TimeHours
                objTimesheetDetailAudit.TimesheetId = objTimesheetDetailTimeNew.TimesheetDetail.TimesheetId
                objTimesheetDetailAudits.Save(objTimesheetDetailAudit, False)
                objTimesheetDetailAudit = Nothing
            End If


        End If

        ' Called before MyBase.Save so it sees the same id and the same stored copy that the audit
        ' step used. It adjusts the running hour totals by the difference between the stored and
        ' incoming hours.
        SaveEmployeeTimesheetSubmission(objTimesheetDetailTimeNew, objTimesheetDetailTimeOld)
        ' The record is written only after the audits and the submission totals. If either of
        ' those saves throws, the entry itself is not saved by this call.
        objTimesheetDetailTimeNew = MyBase.Save(objTimesheetDetailTimeNew, bIsReturnObjectRequired, bIsGuidPK)
        Return objTimesheetDetailTimeNew

    End Function

    ''' <summary>
    ''' Chooses how to move hours in the monthly summary. A zero-GUID id adds the full new hours. A
    ''' changed date takes the old hours off the old day and adds the new hours to the new day. A
    ''' changed TimeHours on the same date applies only the difference. If neither date nor hours
    ''' changed, nothing is touched.
    ''' </summary>
    Private Sub SaveEmployeeTimesheetSubmission(ByVal objTimesheetDetailTimeNew As TimesheetDetailTime, ByVal objTimesheetDetailTimeOld As TimesheetDetailTime)
        If objTimesheetDetailTimeNew.TimesheetDetailTimeId.ToString() = "00000000-0000-0000-0000-000000000000" Then
            AddEmployeeTimesheetSubmissionHours(objTimesheetDetailTimeNew, objTimesheetDetailTimeNew.TimeHours)
        ElseIf objTimesheetDetailTimeNew.TimesheetDate <> objTimesheetDetailTimeOld.TimesheetDate Then
            ' Removes the old hours from the summary of the old date, with dcHours 0 and
            ' dcOldHours as the old value. It uses the stored record so that the old day, account
            ' and employee are used, which can fall in a different month's summary from the new
            ' date.
            AddEmployeeTimesheetSubmissionHours(objTimesheetDetailTimeOld, 0, objTimesheetDetailTimeOld.TimeHours)
            AddEmployeeTimesheetSubmissionHours(objTimesheetDetailTimeNew, objTimesheetDetailTimeNew.TimeHours)
        ElseIf objTimesheetDetailTimeOld.TimeHours <> objTimesheetDetailTimeNew.TimeHours Then
            ' A same-day change is a single adjustment. For example, old 3 and new 5 subtract 3
            ' and add 5, so the day's bucket grows by 2.
            AddEmployeeTimesheetSubmissionHours(objTimesheetDetailTimeNew, objTimesheetDetailTimeNew.TimeHours, objTimesheetDetailTimeOld.TimeHours)
        End If
    End Sub

    ''' <summary>
    ''' Fetches the submission for the entry's employee, account and date, fills in its identifying
    ''' fields, shifts one day's bucket by dcHours minus dcOldHours, and saves it. The bucket is
    ''' adjusted from its current value, not recomputed from all entries, so it stays in step only
    ''' while every change passes through Save.
    ''' </summary>
    Private Sub AddEmployeeTimesheetSubmissionHours(ByVal objTimesheetDetailTime As TimesheetDetailTime, ByVal dcHours As Decimal, Optional ByVal dcOldHours As Decimal = 0)
        Dim objEmployeeTimesheetSubmission As New EmployeeTimesheetSubmission
        Dim objEmployeeTimesheetSubmissions As New EmployeeTimesheetSubmissions

        ' The employee comes from the entry's TimesheetDetail and then its Timesheet. Both must be
        ' loadable for an hours change to be recorded.
        objEmployeeTimesheetSubmission = objEmployeeTimesheetSubmissions.GetEmployeeTimesheetSubmission(objTimesheetDetailTime.TimesheetDetail().Timesheet().EmployeeId.ToString(), objTimesheetDetailTime.AccountId.ToString(), objTimesheetDetailTime.TimesheetDate)
        objEmployeeTimesheetSubmission.AccountId = objTimesheetDetailTime.AccountId
        objEmployeeTimesheetSubmission.EmployeeId = objTimesheetDetailTime.TimesheetDetail().Timesheet().EmployeeId
        ' DateMonth is always the first of the entry's month, built as month "/1/" year text. For
        ' example, month 3 gives "3/1/" followed by the year. Every day in a month therefore maps
        ' to the same summary record.
        objEmployeeTimesheetSubmission.DateMonth = objTimesheetDetailTime.TimesheetDate.Month.ToString() & "/1/" & objTimesheetDetailTime.TimesheetDate.Year.ToString()
        SetEmployeeTimesheetSubmissionDate(objEmployeeTimesheetSubmission, objTimesheetDetailTime.TimesheetDate, dcHours, dcOldHours)
        objEmployeeTimesheetSubmissions.Save(objEmployeeTimesheetSubmission, False)
    End Sub

    ''' <summary>
    ''' Writes into the DayN and HourN pair chosen by the day of the month, with N from 1 to 31. The
    ''' DayN field gets the short-date text, and HourN first loses dcOldHours, then gains dcHours.
    ''' Because Date.Day always lies in that range, every date reaches exactly one case.
    ''' </summary>
    Private Sub SetEmployeeTimesheetSubmissionDate(ByRef objEmployeeTimesheetSubmission As EmployeeTimesheetSubmission, ByVal dtDate As Date, ByVal dcHours As Decimal, Optional ByVal dcOldHours As Decimal = 0)
        Select Case dtDate.Day
            Case 1
                objEmployeeTimesheetSubmission.Day1 = dtDate.ToShortDateString()
                ' Subtracting before adding gives the net change in one pass. For example, with
                ' Hour14 at 8, old 3 and new 5, Hour14 goes 8 → 5 → 10.
                objEmployeeTimesheetSubmission.Hour1 -= dcOldHours
                objEmployeeTimesheetSubmission.Hour1 += dcHours
            Case 2
                objEmployeeTimesheetSubmission.Day2 = dtDate.ToShortDateString()
                objEmployeeTimesheetSubmission.Hour2 -= dcOldHours
                objEmployeeTimesheetSubmission.Hour2 += dcHours
            Case 3
                objEmployeeTimesheetSubmission.Day3 = dtDate.ToShortDateString()
                objEmployeeTimesheetSubmission.Hour3 -= dcOldHours
                objEmployeeTimesheetSubmission.Hour3 += dcHours
            Case 4
                objEmployeeTimesheetSubmission.Day4 = dtDate.ToShortDateString()
                objEmployeeTimesheetSubmission.Hour4 -= dcOldHours
                objEmployeeTimesheetSubmission.Hour4 += dcHours
            Case 5
                objEmployeeTimesheetSubmission.Day5 = dtDate.ToShortDateString()
                objEmployeeTimesheetSubmission.Hour5 -= dcOldHours
                objEmployeeTimesheetSubmission.Hour5 += dcHours
            Case 6
                objEmployeeTimesheetSubmission.Day6 = dtDate.ToShortDateString()
                objEmployeeTimesheetSubmission.Hour6 -= dcOldHours
                objEmployeeTimesheetSubmission.Hour6 += dcHours
            Case 7
                objEmployeeTimesheetSubmission.Day7 = dtDate.ToShortDateString()
                objEmployeeTimesheetSubmission.Hour7 -= dcOldHours
                objEmployeeTimesheetSubmission.Hour7 += dcHours
            Case 8
                objEmployeeTimesheetSubmission.Day8 = dtDate.ToShortDateString()
                objEmployeeTimesheetSubmission.Hour8 -= dcOldHours
                objEmployeeTimesheetSubmission.Hour8 += dcHours
            Case 9
                objEmployeeTimesheetSubmission.Day9 = dtDate.ToShortDateString()
                objEmployeeTimesheetSubmission.Hour9 -= dcOldHours
                objEmployeeTimesheetSubmission.Hour9 += dcHours
            Case 10
                objEmployeeTimesheetSubmission.Day10 = dtDate.ToShortDateString()
                objEmployeeTimesheetSubmission.Hour10 -= dcOldHours
                objEmployeeTimesheetSubmission.Hour10 += dcHours
            Case 11
                objEmployeeTimesheetSubmission.Day11 = dtDate.ToShortDateString()
                objEmployeeTimesheetSubmission.Hour11 -= dcOldHours
                objEmployeeTimesheetSubmission.Hour11 += dcHours
            Case 12
                objEmployeeTimesheetSubmission.Day12 = dtDate.ToShortDateString()
                objEmployeeTimesheetSubmission.Hour12 -= dcOldHours
                objEmployeeTimesheetSubmission.Hour12 += dcHours
            Case 13
                objEmployeeTimesheetSubmission.Day13 = dtDate.ToShortDateString()
                objEmployeeTimesheetSubmission.Hour13 -= dcOldHours
                objEmployeeTimesheetSubmission.Hour13 += dcHours
            Case 14
                objEmployeeTimesheetSubmission.Day14 = dtDate.ToShortDateString()
                objEmployeeTimesheetSubmission.Hour14 -= dcOldHours
                objEmployeeTimesheetSubmission.Hour14 += dcHours
            Case 15
                objEmployeeTimesheetSubmission.Day15 = dtDate.ToShortDateString()
                objEmployeeTimesheetSubmission.Hour15 -= dcOldHours
                objEmployeeTimesheetSubmission.Hour15 += dcHours
            Case 16
                objEmployeeTimesheetSubmission.Day16 = dtDate.ToShortDateString()
                objEmployeeTimesheetSubmission.Hour16 -= dcOldHours
                objEmployeeTimesheetSubmission.Hour16 += dcHours
            Case 17
                objEmployeeTimesheetSubmission.Day17 = dtDate.ToShortDateString()
                objEmployeeTimesheetSubmission.Hour17 -= dcOldHours
                objEmployeeTimesheetSubmission.Hour17 += dcHours
            Case 18
                objEmployeeTimesheetSubmission.Day18 = dtDate.ToShortDateString()
                objEmployeeTimesheetSubmission.Hour18 -= dcOldHours
                objEmployeeTimesheetSubmission.Hour18 += dcHours
            Case 19
                objEmployeeTimesheetSubmission.Day19 = dtDate.ToShortDateString()
                objEmployeeTimesheetSubmission.Hour19 -= dcOldHours
                objEmployeeTimesheetSubmission.Hour19 += dcHours
            Case 20
                objEmployeeTimesheetSubmission.Day20 = dtDate.ToShortDateString()
                objEmployeeTimesheetSubmission.Hour20 -= dcOldHours
                objEmployeeTimesheetSubmission.Hour20 += dcHours
            Case 21
                objEmployeeTimesheetSubmission.Day21 = dtDate.ToShortDateString()
                objEmployeeTimesheetSubmission.Hour21 -= dcOldHours
                objEmployeeTimesheetSubmission.Hour21 += dcHours
            Case 22
                objEmployeeTimesheetSubmission.Day22 = dtDate.ToShortDateString()
                objEmployeeTimesheetSubmission.Hour22 -= dcOldHours
                objEmployeeTimesheetSubmission.Hour22 += dcHours
            Case 23
                objEmployeeTimesheetSubmission.Day23 = dtDate.ToShortDateString()
                objEmployeeTimesheetSubmission.Hour23 -= dcOldHours
                objEmployeeTimesheetSubmission.Hour23 += dcHours
            Case 24
                objEmployeeTimesheetSubmission.Day24 = dtDate.ToShortDateString()
                objEmployeeTimesheetSubmission.Hour24 -= dcOldHours
                objEmployeeTimesheetSubmission.Hour24 += dcHours
            Case 25
                objEmployeeTimesheetSubmission.Day25 = dtDate.ToShortDateString()
                objEmployeeTimesheetSubmission.Hour25 -= dcOldHours
                objEmployeeTimesheetSubmission.Hour25 += dcHours
            Case 26
                objEmployeeTimesheetSubmission.Day26 = dtDate.ToShortDateString()
                objEmployeeTimesheetSubmission.Hour26 -= dcOldHours
                objEmployeeTimesheetSubmission.Hour26 += dcHours
            Case 27
                objEmployeeTimesheetSubmission.Day27 = dtDate.ToShortDateString()
                objEmployeeTimesheetSubmission.Hour27 -= dcOldHours
                objEmployeeTimesheetSubmission.Hour27 += dcHours
            Case 28
                objEmployeeTimesheetSubmission.Day28 = dtDate.ToShortDateString()
                objEmployeeTimesheetSubmission.Hour28 -= dcOldHours
                objEmployeeTimesheetSubmission.Hour28 += dcHours
            Case 29
                objEmployeeTimesheetSubmission.Day29 = dtDate.ToShortDateString()
                objEmployeeTimesheetSubmission.Hour29 -= dcOldHours
                objEmployeeTimesheetSubmission.Hour29 += dcHours
            Case 30
                objEmployeeTimesheetSubmission.Day30 = dtDate.ToShortDateString()
                objEmployeeTimesheetSubmission.Hour30 -= dcOldHours
                objEmployeeTimesheetSubmission.Hour30 += dcHours
            Case 31
                objEmployeeTimesheetSubmission.Day31 = dtDate.ToShortDateString()
                objEmployeeTimesheetSubmission.Hour31 -= dcOldHours
                objEmployeeTimesheetSubmission.Hour31 += dcHours
        End Select
    End Sub

End Class
