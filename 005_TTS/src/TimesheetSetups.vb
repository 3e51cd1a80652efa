Imports TTSL.BALTimeEntry
Imports TTSL.BALMaster
''' <summary>
''' Reads timesheet setup rows through BaseTable. Both public methods turn the same set of optional
''' criteria into one SELECT with AND-joined conditions. One returns a DataTable and the other
''' returns the ArrayList produced by the inherited Search.
''' </summary>
Public Class TimesheetSetups
  Inherits BaseTable

  Public Sub New()
    ' Hands a fresh TimesheetSetup record to BaseTable. Both query methods take their table name
    ' from the inherited objBaseRecordObject, so the table queried follows from this record type.
    MyBase.New(New TimesheetSetup)
  End Sub

  ''' <summary>
  ''' Builds and runs a filtered query and returns the first table of the resulting DataSet. Every
  ''' optional argument left at its default adds no condition, so a call with no arguments returns
  ''' every row whose StatusId differs from the fixed literal near the end. String arguments must be
  ''' empty rather than Nothing, because each filter check reads Length. strfield replaces the *
  ''' column list, and strJoin adds join clauses between FROM and WHERE.
  ''' </summary>
  Public Function GetTimesheetSetupDataTable(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudTimesheetSetupId As String = "", Optional ByVal bShowClockStartEnd As Boolean = False, Optional ByVal bShowClientinTimesheet As Boolean = False, Optional ByVal bShowDescriptioninWeekView As Boolean = False, Optional ByVal bShowCompletedProjectinTimesheet As Boolean = False, Optional ByVal bShowCompletedTaskinTimeSheet As Boolean = False, Optional ByVal bShowWorkTypeinTimeSheet As Boolean = False, Optional ByVal bShowCostCenterinTimeSheet As Boolean = False, Optional ByVal bShowTimeOffinTimesheet As Boolean = False, Optional ByVal bShowCopyTimesheetButton As Boolean = False, Optional ByVal bShowCopyActivitiesButtonInTimesheet As Boolean = False, Optional ByVal bEnableOfflineTimesheet As Boolean = False, Optional ByVal bShowAllinApprovalPopup As Boolean = False, Optional ByVal bShowTaskPercentageInTimesheet As Boolean = False, Optional ByVal bCalculateTaskPercentageAutomatically As Boolean = False, Optional ByVal intNumberOfBlankRowsinTimesheet As Integer = 0, Optional ByVal intTimesheetPeriodsOverdue As Integer = 0, Optional ByVal gudTimeEntryHoursFormatId As String = "", Optional ByVal gudTimeEntryClockFormatId As String = "", Optional ByVal gudShowAdditionalTaskInformationTypeinTimesheetId As String = "", Optional ByVal gudShowAdditionalProjectInformationTypeinTimesheetId As String = "", Optional ByVal gudTimeEntryModeId As String = "", Optional ByVal gudSortTimesheetById As String = "", Optional ByVal gudShowCostCenterInTimesheetById As String = "", Optional ByVal strTimesheetPrintFooter As String = "", Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As Date = #1/1/1900#, Optional ByVal dtCreationDate As Date = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As Date = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strTimeEntryHoursFormat As String = "", Optional ByVal strTimeEntryClockFormat As String = "", Optional ByVal strShowAdditionalTaskInformationTypeinTimesheet As String = "", Optional ByVal strShowAdditionalProjectInformationTypeinTimesheet As String = "", Optional ByVal strTimeEntryMode As String = "", Optional ByVal strSortTimesheetBy As String = "", Optional ByVal strShowCostCenterInTimesheetBy As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "", Optional ByVal strfield() As String = Nothing, Optional ByVal strJoin() As String = Nothing) As DataTable
    Dim strsql As String
    Dim dtTimesheetSetup As DataTable
    Dim strFields As String
    ' The column list is appended straight after this keyword, so strsql must not gain anything
    ' else before the strfield branch runs.
    strsql = " SELECT "
    ' Every text argument is escaped up front, before any Length test or concatenation, so each
    ' value placed inside a quoted literal below has its single quotes doubled. Escaping never
    ' shortens a value, so a non-empty argument still passes its Length check.
    gudTimesheetSetupId = QuoteText(gudTimesheetSetupId)
    gudTimeEntryHoursFormatId = QuoteText(gudTimeEntryHoursFormatId)
    gudTimeEntryClockFormatId = QuoteText(gudTimeEntryClockFormatId)
    gudShowAdditionalTaskInformationTypeinTimesheetId = QuoteText(gudShowAdditionalTaskInformationTypeinTimesheetId)
    gudShowAdditionalProjectInformationTypeinTimesheetId = QuoteText(gudShowAdditionalProjectInformationTypeinTimesheetId)
    gudTimeEntryModeId = QuoteText(gudTimeEntryModeId)
    gudSortTimesheetById = QuoteText(gudSortTimesheetById)
    gudShowCostCenterInTimesheetById = QuoteText(gudShowCostCenterInTimesheetById)
    strTimesheetPrintFooter = QuoteText(strTimesheetPrintFooter)
    gudStatusId = QuoteText(gudStatusId)
    gudCreatedById = QuoteText(gudCreatedById)
    gudModifyById = QuoteText(gudModifyById)
    gudAccountId = QuoteText(gudAccountId)
    strTimeEntryHoursFormat = QuoteText(strTimeEntryHoursFormat)
    strTimeEntryClockFormat = QuoteText(strTimeEntryClockFormat)
    strShowAdditionalTaskInformationTypeinTimesheet = QuoteText(strShowAdditionalTaskInformationTypeinTimesheet)
    strShowAdditionalProjectInformationTypeinTimesheet = QuoteText(strShowAdditionalProjectInformationTypeinTimesheet)
    strTimeEntryMode = QuoteText(strTimeEntryMode)
    strSortTimesheetBy = QuoteText(strSortTimesheetBy)
    strShowCostCenterInTimesheetBy = QuoteText(strShowCostCenterInTimesheetBy)
    strStatus = QuoteText(strStatus)
    strAccount = QuoteText(strAccount)
    Dim strTableName As String
    ' Every condition is prefixed with this table name. Join clauses from strJoin can bring in
    ' other tables that share column names such as StatusId or AccountId, and an unqualified name
    ' would then be ambiguous.
    strTableName = objBaseRecordObject.GetTableName()
    Dim str As String
    str = ""
    ' With no column list the whole row is selected, and FROM is added here because the loop
    ' below, which normally adds it, is skipped.
    If strfield Is Nothing Then
      strsql = strsql + " * FROM " + objBaseRecordObject.GetTableName()
    Else
      Dim icount As Integer
      icount = 0
      For Each strFields In strfield
        ' FROM is attached only after the last column, found by comparing the running position
        ' with Count - 1. Position is counted rather than compared by value, so repeated column
        ' names still work. For example, {"T.A", "T.B"} gives " SELECT T.A, T.B FROM <table>": the
        ' first pass adds "T.A, " and the second pass adds "T.B FROM <table>".
        If icount = strfield.Count - 1 Then
          strsql = strsql + strFields + " FROM " + objBaseRecordObject.GetTableName()
        Else
          strsql = strsql + strFields + ", "
        End If
        icount = icount + 1
      Next
    End If
    ' Each join fragment is added verbatim with one leading space, after FROM and before the WHERE
    ' text. Fragments must therefore be complete clauses, such as a full JOIN ... ON ..., in the
    ' order they should appear.
    If Not strJoin Is Nothing Then
      For Each strFields In strJoin
        strsql = strsql + " " + strFields
      Next
    End If
    ' Each condition follows the same pattern. " and " is placed in front only when str already
    ' holds a condition, and each condition starts with its own space. For example, an Id of abc
    ' with bWithOutDelete True gives " T.TimesheetSetupId = 'abc' and  T.StatusId  <> '…'", where
    ' T is the table name.
    If gudTimesheetSetupId.Length > 0 Then
      str = str + IIf(str = "", "", " and ") & " " & strTableName & ".TimesheetSetupId = '" & gudTimesheetSetupId & "'"
    End If
    ' The flag conditions are added only when the argument is True, so the inline If always yields
    ' 1 here. Passing False leaves that column unfiltered rather than matching rows where it is 0.
    If bShowClockStartEnd = True Then
      str = str + IIf(str = "", "", " and ") & " " & strTableName & ".ShowClockStartEnd = " & If(bShowClockStartEnd, "1", "0") & ""
    End If
    If bShowClientinTimesheet = True Then
      str = str + IIf(str = "", "", " and ") & " " & strTableName & ".ShowClientinTimesheet = " & If(bShowClientinTimesheet, "1", "0") & ""
    End If
    If bShowDescriptioninWeekView = True Then
      str = str + IIf(str = "", "", " and ") & " " & strTableName & ".ShowDescriptioninWeekView = " & If(bShowDescriptioninWeekView, "1", "0") & ""
    End If
    If bShowCompletedProjectinTimesheet = True Then
      str = str + IIf(str = "", "", " and ") & " " & strTableName & ".ShowCompletedProjectinTimesheet = " & If(bShowCompletedProjectinTimesheet, "1", "0") & ""
    End If
    If bShowCompletedTaskinTimeSheet = True Then
      str = str + IIf(str = "", "", " and ") & " " & strTableName & ".ShowCompletedTaskinTimeSheet = " & If(bShowCompletedTaskinTimeSheet, "1", "0") & ""
    End If
    If bShowWorkTypeinTimeSheet = True Then
      str = str + IIf(str = "", "", " and ") & " " & strTableName & ".ShowWorkTypeinTimeSheet = " & If(bShowWorkTypeinTimeSheet, "1", "0") & ""
    End If
    If bShowCostCenterinTimeSheet = True Then
      str = str + IIf(str = "", "", " and ") & " " & strTableName & ".ShowCostCenterinTimeSheet = " & If(bShowCostCenterinTimeSheet, "1", "0") & ""
    End If
    If bShowTimeOffinTimesheet = True Then
      str = str + IIf(str = "", "", " and ") & " " & strTableName & ".ShowTimeOffinTimesheet = " & If(bShowTimeOffinTimesheet, "1", "0") & ""
    End If
    If bShowCopyTimesheetButton = True Then
      str = str + IIf(str = "", "", " and ") & " " & strTableName & ".ShowCopyTimesheetButton = " & If(bShowCopyTimesheetButton, "1", "0") & ""
    End If
    If bShowCopyActivitiesButtonInTimesheet = True Then
      str = str + IIf(str = "", "", " and ") & " " & strTableName & ".ShowCopyActivitiesButtonInTimesheet = " & If(bShowCopyActivitiesButtonInTimesheet, "1", "0") & ""
    End If
    If bEnableOfflineTimesheet = True Then
      str = str + IIf(str = "", "", " and ") & " " & strTableName & ".EnableOfflineTimesheet = " & If(bEnableOfflineTimesheet, "1", "0") & ""
    End If
    If bShowAllinApprovalPopup = True Then
      str = str + IIf(str = "", "", " and ") & " " & strTableName & ".ShowAllinApprovalPopup = " & If(bShowAllinApprovalPopup, "1", "0") & ""
    End If
    If bShowTaskPercentageInTimesheet = True Then
      str = str + IIf(str = "", "", " and ") & " " & strTableName & ".ShowTaskPercentageInTimesheet = " & If(bShowTaskPercentageInTimesheet, "1", "0") & ""
    End If
    If bCalculateTaskPercentageAutomatically = True Then
      str = str + IIf(str = "", "", " and ") & " " & strTableName & ".CalculateTaskPercentageAutomatically = " & If(bCalculateTaskPercentageAutomatically, "1", "0") & ""
    End If
    ' Integer criteria filter only when above zero, so 0 and negative values mean no condition. A
    ' value of 3 adds "T.NumberOfBlankRowsinTimesheet = 3", written as an unquoted number.
    If intNumberOfBlankRowsinTimesheet > 0 Then
      str = str + IIf(str = "", "", " and ") & " " & strTableName & ".NumberOfBlankRowsinTimesheet = " & intNumberOfBlankRowsinTimesheet & ""
    End If
    If intTimesheetPeriodsOverdue > 0 Then
      str = str + IIf(str = "", "", " and ") & " " & strTableName & ".TimesheetPeriodsOverdue = " & intTimesheetPeriodsOverdue & ""
    End If
    ' Id criteria are compared as quoted text for exact equality, using the escaped value from the
    ' top of the method.
    If gudTimeEntryHoursFormatId.Length > 0 Then
      str = str + IIf(str = "", "", " and ") & " " & strTableName & ".TimeEntryHoursFormatId = '" & gudTimeEntryHoursFormatId & "'"
    End If
    If gudTimeEntryClockFormatId.Length > 0 Then
      str = str + IIf(str = "", "", " and ") & " " & strTableName & ".TimeEntryClockFormatId = '" & gudTimeEntryClockFormatId & "'"
    End If
    If gudShowAdditionalTaskInformationTypeinTimesheetId.Length > 0 Then
      str = str + IIf(str = "", "", " and ") & " " & strTableName & ".ShowAdditionalTaskInformationTypeinTimesheetId = '" & gudShowAdditionalTaskInformationTypeinTimesheetId & "'"
    End If
    If gudShowAdditionalProjectInformationTypeinTimesheetId.Length > 0 Then
      str = str + IIf(str = "", "", " and ") & " " & strTableName & ".ShowAdditionalProjectInformationTypeinTimesheetId = '" & gudShowAdditionalProjectInformationTypeinTimesheetId & "'"
    End If
    If gudTimeEntryModeId.Length > 0 Then
      str = str + IIf(str = "", "", " and ") & " " & strTableName & ".TimeEntryModeId = '" & gudTimeEntryModeId & "'"
    End If
    If gudSortTimesheetById.Length > 0 Then
      str = str + IIf(str = "", "", " and ") & " " & strTableName & ".SortTimesheetById = '" & gudSortTimesheetById & "'"
    End If
    If gudShowCostCenterInTimesheetById.Length > 0 Then
      str = str + IIf(str = "", "", " and ") & " " & strTableName & ".ShowCostCenterInTimesheetById = '" & gudShowCostCenterInTimesheetById & "'"
    End If
    ' The footer is matched as a substring with LIKE '%…%', so any row whose footer contains the
    ' text qualifies. Only single quotes were escaped, so a % or _ in the argument still acts as a
    ' LIKE wildcard.
    If strTimesheetPrintFooter.Length > 0 Then
      str = str + IIf(str = "", "", " and ") & " " & strTableName & ".TimesheetPrintFooter like '%" & strTimesheetPrintFooter & "%'"
    End If
    If gudStatusId.Length > 0 Then
      str = str + IIf(str = "", "", " and ") & " " & strTableName & ".StatusId = '" & gudStatusId & "'"
    End If
    ' #1/1/1900# is the "not given" marker for every date argument, so that exact date can never
    ' be searched for. Any other date is formatted by Utilities.SqlDate and compared for equality
    ' as a quoted literal.
    If dtStatusChangeDate <> #1/1/1900# Then
      str = str + IIf(str = "", "", " and ") & " " & strTableName & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
    End If
    If dtCreationDate <> #1/1/1900# Then
      str = str + IIf(str = "", "", " and ") & " " & strTableName & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
    End If
    If gudCreatedById.Length > 0 Then
      str = str + IIf(str = "", "", " and ") & " " & strTableName & ".CreatedById = '" & gudCreatedById & "'"
    End If
    If dtModificationDate <> #1/1/1900# Then
      str = str + IIf(str = "", "", " and ") & " " & strTableName & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
    End If
    If gudModifyById.Length > 0 Then
      str = str + IIf(str = "", "", " and ") & " " & strTableName & ".ModifyById = '" & gudModifyById & "'"
    End If
    If gudAccountId.Length > 0 Then
      str = str + IIf(str = "", "", " and ") & " " & strTableName & ".AccountId = '" & gudAccountId & "'"
    End If
    ' Name criteria filter through a subquery on the matching lookup table. The setup's Id must be
    ' among the Ids whose Name contains the text, so a partial name can match several lookup rows
    ' at once. These conditions combine with AND alongside any exact Id given for the same column.
    If strTimeEntryHoursFormat.Length > 0 Then
      str = str + IIf(str = "", "", " and ") & " " & strTableName & ".TimeEntryHoursFormatId in (Select TimeEntryHoursFormatId from tblTimeEntryHoursFormat where Name like '%" & strTimeEntryHoursFormat & "%')"
    End If
    If strTimeEntryClockFormat.Length > 0 Then
      str = str + IIf(str = "", "", " and ") & " " & strTableName & ".TimeEntryClockFormatId in (Select TimeEntryClockFormatId from tblTimeEntryClockFormat where Name like '%" & strTimeEntryClockFormat & "%')"
    End If
    If strShowAdditionalTaskInformationTypeinTimesheet.Length > 0 Then
      str = str + IIf(str = "", "", " and ") & " " & strTableName & ".ShowAdditionalTaskInformationTypeinTimesheetId in (Select ShowAdditionalTaskInformationTypeinTimesheetId from tblShowAdditionalTaskInformationTypeinTimesheet where Name like '%" & strShowAdditionalTaskInformationTypeinTimesheet & "%')"
    End If
    If strShowAdditionalProjectInformationTypeinTimesheet.Length > 0 Then
      str = str + IIf(str = "", "", " and ") & " " & strTableName & ".ShowAdditionalProjectInformationTypeinTimesheetId in (Select ShowAdditionalProjectInformationTypeinTimesheetId from tblShowAdditionalProjectInformationTypeinTimesheet where Name like '%" & strShowAdditionalProjectInformationTypeinTimesheet & "%')"
    End If
    If strTimeEntryMode.Length > 0 Then
      str = str + IIf(str = "", "", " and ") & " " & strTableName & ".TimeEntryModeId in (Select TimeEntryModeId from tblTimeEntryMode where Name like '%" & strTimeEntryMode & "%')"
    End If
    If strSortTimesheetBy.Length > 0 Then
      str = str + IIf(str = "", "", " and ") & " " & strTableName & ".SortTimesheetById in (Select SortTimesheetById from tblSortTimesheetBy where Name like '%" & strSortTimesheetBy & "%')"
    End If
    If strShowCostCenterInTimesheetBy.Length > 0 Then
      str = str + IIf(str = "", "", " and ") & " " & strTableName & ".ShowCostCenterInTimesheetById in (Select ShowCostCenterInTimesheetById from tblShowCostCenterInTimesheetBy where Name like '%" & strShowCostCenterInTimesheetBy & "%')"
    End If
    ' Combined with the default bWithOutDelete condition below, a status name that matches only
    ' the excluded StatusId returns no rows unless bWithOutDelete is False.
    If strStatus.Length > 0 Then
      str = str + IIf(str = "", "", " and ") & " " & strTableName & ".StatusId in (Select StatusId from tblStatus where Name like '%" & strStatus & "%')"
    End If
    If strAccount.Length > 0 Then
      str = str + IIf(str = "", "", " and ") & " " & strTableName & ".AccountId in (Select AccountId from tblAccount where Name like '%" & strAccount & "%')"
    End If
    ' On by default. It excludes rows carrying the fixed StatusId literal, and because it is ANDed
    ' with everything else it also applies when gudStatusId names a specific status. Pass False to
    ' include those rows.
    If bWithOutDelete = True Then
      str = str + IIf(str = "", "", " and ") & " " & strTableName & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
    End If
    ' WHERE is added only when at least one condition exists. No space follows "where" because
    ' every condition already begins with one, as traced at the first filter.
    strsql = strsql + IIf(str = "", "", " where") + str
    ' Newest setups come first. CreationDate is qualified with the table name for the same reason
    ' as the filters.
    strsql = strsql + " ORDER BY " + strTableName + ".CreationDate  DESC"
    ' Only the first table of the DataSet is returned, which holds this single SELECT's result.
    dtTimesheetSetup = GetDataSet(strsql).Tables(0)
    Return dtTimesheetSetup
  End Function

  ''' <summary>
  ''' Takes the same criteria as GetTimesheetSetupDataTable, apart from the column list and joins.
  ''' It builds an identical WHERE and ORDER BY and returns the ArrayList from the inherited Search.
  ''' The same preconditions apply: strings empty rather than Nothing, a date of #1/1/1900# meaning
  ''' no date, and integers above zero to filter.
  ''' </summary>
  Public Function GetTimesheetSetups(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudTimesheetSetupId As String = "", Optional ByVal bShowClockStartEnd As Boolean = False, Optional ByVal bShowClientinTimesheet As Boolean = False, Optional ByVal bShowDescriptioninWeekView As Boolean = False, Optional ByVal bShowCompletedProjectinTimesheet As Boolean = False, Optional ByVal bShowCompletedTaskinTimeSheet As Boolean = False, Optional ByVal bShowWorkTypeinTimeSheet As Boolean = False, Optional ByVal bShowCostCenterinTimeSheet As Boolean = False, Optional ByVal bShowTimeOffinTimesheet As Boolean = False, Optional ByVal bShowCopyTimesheetButton As Boolean = False, Optional ByVal bShowCopyActivitiesButtonInTimesheet As Boolean = False, Optional ByVal bEnableOfflineTimesheet As Boolean = False, Optional ByVal bShowAllinApprovalPopup As Boolean = False, Optional ByVal bShowTaskPercentageInTimesheet As Boolean = False, Optional ByVal bCalculateTaskPercentageAutomatically As Boolean = False, Optional ByVal intNumberOfBlankRowsinTimesheet As Integer = 0, Optional ByVal intTimesheetPeriodsOverdue As Integer = 0, Optional ByVal gudTimeEntryHoursFormatId As String = "", Optional ByVal gudTimeEntryClockFormatId As String = "", Optional ByVal gudShowAdditionalTaskInformationTypeinTimesheetId As String = "", Optional ByVal gudShowAdditionalProjectInformationTypeinTimesheetId As String = "", Optional ByVal gudTimeEntryModeId As String = "", Optional ByVal gudSortTimesheetById As String = "", Optional ByVal gudShowCostCenterInTimesheetById As String = "", Optional ByVal strTimesheetPrintFooter As String = "", Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As Date = #1/1/1900#, Optional ByVal dtCreationDate As Date = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As Date = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strTimeEntryHoursFormat As String = "", Optional ByVal strTimeEntryClockFormat As String = "", Optional ByVal strShowAdditionalTaskInformationTypeinTimesheet As String = "", Optional ByVal strShowAdditionalProjectInformationTypeinTimesheet As String = "", Optional ByVal strTimeEntryMode As String = "", Optional ByVal strSortTimesheetBy As String = "", Optional ByVal strShowCostCenterInTimesheetBy As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "") As ArrayList
    Dim strsql As String
    ' The column list is always * and no joins can be added, so FROM is written at once. The
    ' table-qualified names used below remain valid against the single table.
    strsql = " SELECT * FROM " + objBaseRecordObject.GetTableName()
    ' Escaping runs first here too, so the Length checks and literals below use the doubled-quote
    ' values.
    gudTimesheetSetupId = QuoteText(gudTimesheetSetupId)
    gudTimeEntryHoursFormatId = QuoteText(gudTimeEntryHoursFormatId)
    gudTimeEntryClockFormatId = QuoteText(gudTimeEntryClockFormatId)
    gudShowAdditionalTaskInformationTypeinTimesheetId = QuoteText(gudShowAdditionalTaskInformationTypeinTimesheetId)
    gudShowAdditionalProjectInformationTypeinTimesheetId = QuoteText(gudShowAdditionalProjectInformationTypeinTimesheetId)
    gudTimeEntryModeId = QuoteText(gudTimeEntryModeId)
    gudSortTimesheetById = QuoteText(gudSortTimesheetById)
    gudShowCostCenterInTimesheetById = QuoteText(gudShowCostCenterInTimesheetById)
    strTimesheetPrintFooter = QuoteText(strTimesheetPrintFooter)
    gudStatusId = QuoteText(gudStatusId)
    gudCreatedById = QuoteText(gudCreatedById)
    gudModifyById = QuoteText(gudModifyById)
    gudAccountId = QuoteText(gudAccountId)
    strTimeEntryHoursFormat = QuoteText(strTimeEntryHoursFormat)
    strTimeEntryClockFormat = QuoteText(strTimeEntryClockFormat)
    strShowAdditionalTaskInformationTypeinTimesheet = QuoteText(strShowAdditionalTaskInformationTypeinTimesheet)
    strShowAdditionalProjectInformationTypeinTimesheet = QuoteText(strShowAdditionalProjectInformationTypeinTimesheet)
    strTimeEntryMode = QuoteText(strTimeEntryMode)
    strSortTimesheetBy = QuoteText(strSortTimesheetBy)
    strShowCostCenterInTimesheetBy = QuoteText(strShowCostCenterInTimesheetBy)
    strStatus = QuoteText(strStatus)
    strAccount = QuoteText(strAccount)
    Dim strTableName As String
    strTableName = objBaseRecordObject.GetTableName()
    Dim str As String
    str = ""
    ' The conditions from here down mirror the other method one for one. A criterion added or
    ' changed in one method needs the same change in the other for the two to return the same
    ' rows.
    If gudTimesheetSetupId.Length > 0 Then
      str = str + IIf(str = "", "", " and ") & " " & strTableName & ".TimesheetSetupId = '" & gudTimesheetSetupId & "'"
    End If
    ' As in the other method, only a True flag adds a condition, always comparing the column to 1.
    If bShowClockStartEnd = True Then
      str = str + IIf(str = "", "", " and ") & " " & strTableName & ".ShowClockStartEnd = " & If(bShowClockStartEnd, "1", "0") & ""
    End If
    If bShowClientinTimesheet = True Then
      str = str + IIf(str = "", "", " and ") & " " & strTableName & ".ShowClientinTimesheet = " & If(bShowClientinTimesheet, "1", "0") & ""
    End If
    If bShowDescriptioninWeekView = True Then
      str = str + IIf(str = "", "", " and ") & " " & strTableName & ".ShowDescriptioninWeekView = " & If(bShowDescriptioninWeekView, "1", "0") & ""
    End If
    If bShowCompletedProjectinTimesheet = True Then
      str = str + IIf(str = "", "", " and ") & " " & strTableName & ".ShowCompletedProjectinTimesheet = " & If(bShowCompletedProjectinTimesheet, "1", "0") & ""
    End If
    If bShowCompletedTaskinTimeSheet = True Then
      str = str + IIf(str = "", "", " and ") & " " & strTableName & ".ShowCompletedTaskinTimeSheet = " & If(bShowCompletedTaskinTimeSheet, "1", "0") & ""
    End If
    If bShowWorkTypeinTimeSheet = True Then
      str = str + IIf(str = "", "", " and ") & " " & strTableName & ".ShowWorkTypeinTimeSheet = " & If(bShowWorkTypeinTimeSheet, "1", "0") & ""
    End If
    If bShowCostCenterinTimeSheet = True Then
      str = str + IIf(str = "", "", " and ") & " " & strTableName & ".ShowCostCenterinTimeSheet = " & If(bShowCostCenterinTimeSheet, "1", "0") & ""
    End If
    If bShowTimeOffinTimesheet = True Then
      str = str + IIf(str = "", "", " and ") & " " & strTableName & ".ShowTimeOffinTimesheet = " & If(bShowTimeOffinTimesheet, "1", "0") & ""
    End If
    If bShowCopyTimesheetButton = True Then
      str = str + IIf(str = "", "", " and ") & " " & strTableName & ".ShowCopyTimesheetButton = " & If(bShowCopyTimesheetButton, "1", "0") & ""
    End If
    If bShowCopyActivitiesButtonInTimesheet = True Then
      str = str + IIf(str = "", "", " and ") & " " & strTableName & ".ShowCopyActivitiesButtonInTimesheet = " & If(bShowCopyActivitiesButtonInTimesheet, "1", "0") & ""
    End If
    If bEnableOfflineTimesheet = True Then
      str = str + IIf(str = "", "", " and ") & " " & strTableName & ".EnableOfflineTimesheet = " & If(bEnableOfflineTimesheet, "1", "0") & ""
    End If
    If bShowAllinApprovalPopup = True Then
      str = str + IIf(str = "", "", " and ") & " " & strTableName & ".ShowAllinApprovalPopup = " & If(bShowAllinApprovalPopup, "1", "0") & ""
    End If
    If bShowTaskPercentageInTimesheet = True Then
      str = str + IIf(str = "", "", " and ") & " " & strTableName & ".ShowTaskPercentageInTimesheet = " & If(bShowTaskPercentageInTimesheet, "1", "0") & ""
    End If
    If bCalculateTaskPercentageAutomatically = True Then
      str = str + IIf(str = "", "", " and ") & " " & strTableName & ".CalculateTaskPercentageAutomatically = " & If(bCalculateTaskPercentageAutomatically, "1", "0") & ""
    End If
    ' Values of zero or below mean no filter on this count.
    If intNumberOfBlankRowsinTimesheet > 0 Then
      str = str + IIf(str = "", "", " and ") & " " & strTableName & ".NumberOfBlankRowsinTimesheet = " & intNumberOfBlankRowsinTimesheet & ""
    End If
    If intTimesheetPeriodsOverdue > 0 Then
      str = str + IIf(str = "", "", " and ") & " " & strTableName & ".TimesheetPeriodsOverdue = " & intTimesheetPeriodsOverdue & ""
    End If
    If gudTimeEntryHoursFormatId.Length > 0 Then
      str = str + IIf(str = "", "", " and ") & " " & strTableName & ".TimeEntryHoursFormatId = '" & gudTimeEntryHoursFormatId & "'"
    End If
    If gudTimeEntryClockFormatId.Length > 0 Then
      str = str + IIf(str = "", "", " and ") & " " & strTableName & ".TimeEntryClockFormatId = '" & gudTimeEntryClockFormatId & "'"
    End If
    If gudShowAdditionalTaskInformationTypeinTimesheetId.Length > 0 Then
      str = str + IIf(str = "", "", " and ") & " " & strTableName & ".ShowAdditionalTaskInformationTypeinTimesheetId = '" & gudShowAdditionalTaskInformationTypeinTimesheetId & "'"
    End If
    If gudShowAdditionalProjectInformationTypeinTimesheetId.Length > 0 Then
      str = str + IIf(str = "", "", " and ") & " " & strTableName & ".ShowAdditionalProjectInformationTypeinTimesheetId = '" & gudShowAdditionalProjectInformationTypeinTimesheetId & "'"
    End If
    If gudTimeEntryModeId.Length > 0 Then
      str = str + IIf(str = "", "", " and ") & " " & strTableName & ".TimeEntryModeId = '" & gudTimeEntryModeId & "'"
    End If
    If gudSortTimesheetById.Length > 0 Then
      str = str + IIf(str = "", "", " and ") & " " & strTableName & ".SortTimesheetById = '" & gudSortTimesheetById & "'"
    End If
    If gudShowCostCenterInTimesheetById.Length > 0 Then
      str = str + IIf(str = "", "", " and ") & " " & strTableName & ".ShowCostCenterInTimesheetById = '" & gudShowCostCenterInTimesheetById & "'"
    End If
    If strTimesheetPrintFooter.Length > 0 Then
      str = str + IIf(str = "", "", " and ") & " " & strTableName & ".TimesheetPrintFooter like '%" & strTimesheetPrintFooter & "%'"
    End If
    If gudStatusId.Length > 0 Then
      str = str + IIf(str = "", "", " and ") & " " & strTableName & ".StatusId = '" & gudStatusId & "'"
    End If
    ' The 1900-01-01 default stands for no date, and other dates pass through Utilities.SqlDate
    ' before being quoted.
    If dtStatusChangeDate <> #1/1/1900# Then
      str = str + IIf(str = "", "", " and ") & " " & strTableName & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
    End If
    If dtCreationDate <> #1/1/1900# Then
      str = str + IIf(str = "", "", " and ") & " " & strTableName & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
    End If
    If gudCreatedById.Length > 0 Then
      str = str + IIf(str = "", "", " and ") & " " & strTableName & ".CreatedById = '" & gudCreatedById & "'"
    End If
    If dtModificationDate <> #1/1/1900# Then
      str = str + IIf(str = "", "", " and ") & " " & strTableName & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
    End If
    If gudModifyById.Length > 0 Then
      str = str + IIf(str = "", "", " and ") & " " & strTableName & ".ModifyById = '" & gudModifyById & "'"
    End If
    If gudAccountId.Length > 0 Then
      str = str + IIf(str = "", "", " and ") & " " & strTableName & ".AccountId = '" & gudAccountId & "'"
    End If
    ' The lookup subqueries match any lookup row whose Name contains the escaped text.
    If strTimeEntryHoursFormat.Length > 0 Then
      str = str + IIf(str = "", "", " and ") & " " & strTableName & ".TimeEntryHoursFormatId in (Select TimeEntryHoursFormatId from tblTimeEntryHoursFormat where Name like '%" & strTimeEntryHoursFormat & "%')"
    End If
    If strTimeEntryClockFormat.Length > 0 Then
      str = str + IIf(str = "", "", " and ") & " " & strTableName & ".TimeEntryClockFormatId in (Select TimeEntryClockFormatId from tblTimeEntryClockFormat where Name like '%" & strTimeEntryClockFormat & "%')"
    End If
    If strShowAdditionalTaskInformationTypeinTimesheet.Length > 0 Then
      str = str + IIf(str = "", "", " and ") & " " & strTableName & ".ShowAdditionalTaskInformationTypeinTimesheetId in (Select ShowAdditionalTaskInformationTypeinTimesheetId from tblShowAdditionalTaskInformationTypeinTimesheet where Name like '%" & strShowAdditionalTaskInformationTypeinTimesheet & "%')"
    End If
    If strShowAdditionalProjectInformationTypeinTimesheet.Length > 0 Then
      str = str + IIf(str = "", "", " and ") & " " & strTableName & ".ShowAdditionalProjectInformationTypeinTimesheetId in (Select ShowAdditionalProjectInformationTypeinTimesheetId from tblShowAdditionalProjectInformationTypeinTimesheet where Name like '%" & strShowAdditionalProjectInformationTypeinTimesheet & "%')"
    End If
    If strTimeEntryMode.Length > 0 Then
      str = str + IIf(str = "", "", " and ") & " " & strTableName & ".TimeEntryModeId in (Select TimeEntryModeId from tblTimeEntryMode where Name like '%" & strTimeEntryMode & "%')"
    End If
    If strSortTimesheetBy.Length > 0 Then
      str = str + IIf(str = "", "", " and ") & " " & strTableName & ".SortTimesheetById in (Select SortTimesheetById from tblSortTimesheetBy where Name like '%" & strSortTimesheetBy & "%')"
    End If
    If strShowCostCenterInTimesheetBy.Length > 0 Then
      str = str + IIf(str = "", "", " and ") & " " & strTableName & ".ShowCostCenterInTimesheetById in (Select ShowCostCenterInTimesheetById from tblShowCostCenterInTimesheetBy where Name like '%" & strShowCostCenterInTimesheetBy & "%')"
    End If
    If strStatus.Length > 0 Then
      str = str + IIf(str = "", "", " and ") & " " & strTableName & ".StatusId in (Select StatusId from tblStatus where Name like '%" & strStatus & "%')"
    End If
    If strAccount.Length > 0 Then
      str = str + IIf(str = "", "", " and ") & " " & strTableName & ".AccountId in (Select AccountId from tblAccount where Name like '%" & strAccount & "%')"
    End If
    ' The exclusion of the fixed StatusId is on unless the caller passes False, and it is ANDed
    ' with any status criteria above.
    If bWithOutDelete = True Then
      str = str + IIf(str = "", "", " and ") & " " & strTableName & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
    End If
    ' Each condition carries its own leading space, so "where" needs none after it.
    strsql = strsql + IIf(str = "", "", " where") + str
    strsql = strsql + " ORDER BY " + strTableName + ".CreationDate  DESC"
    ' The finished SQL, with conditions and ordering, goes to the inherited Search, and its
    ' ArrayList is returned unchanged.
    Return Search(strsql)
  End Function

  ''' <summary>
  ''' Doubles single quotes so a value can sit inside a '...' SQL literal. For example, O'Neil
  ''' becomes O''Neil, which the database reads back as O'Neil. It escapes nothing else, so LIKE
  ''' wildcards in the value keep their meaning.
  ''' </summary>
  Private Shared Function QuoteText(ByVal strValue As String) As String
    ' Nothing is returned unchanged rather than turned into an empty string. The callers' Length
    ' checks therefore depend on receiving strings, which the "" defaults provide when an argument
    ' is omitted.
    If strValue Is Nothing Then
      Return strValue
    End If
    Return strValue.Replace("'", "''")
  End Function
End Class
