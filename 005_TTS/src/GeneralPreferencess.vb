''' <summary>
''' Builds and runs filtered SELECT queries over the table named by the GeneralPreferences record
''' object, returning either a DataTable or the ArrayList produced by Search. Both query methods
''' follow one pattern. Each optional argument left off its default adds one equality, LIKE or
''' sub-select condition. The conditions are joined with and, and rows are ordered by CreationDate,
''' newest first. The record object given to the base constructor supplies the table name that
''' qualifies every column, and only GetGeneralPreferencesDataTable lets callers pick columns and
''' append joins.
''' </summary>
Public Class GeneralPreferencess
    Inherits BaseTable

    ''' <summary>
    ''' Hands a new GeneralPreferences record object to BaseTable; both query methods then read the
    ''' table name through objBaseRecordObject.GetTableName.
    ''' </summary>
    Sub New()
        MyBase.New(New GeneralPreferences)
    End Sub

    ''' <summary>
    ''' Returns the first table of the DataSet that GetDataSet yields for the assembled query.
    ''' Default values mean "no filter": empty strings, False, 0 and the date 1/1/1900 add nothing.
    ''' A call with no arguments therefore returns every row except those excluded by
    ''' bWithOutDelete. String arguments must not be Nothing, because each one is tested through
    ''' .Length directly.
    ''' </summary>
    Public Function GetGeneralPreferencesDataTable(Optional bWithOutDelete As Boolean = True, Optional ByVal gudGeneralPreferencesId As String = "", Optional ByVal bEnablePasswordComplexity As Boolean = False, Optional ByVal bLockSubmittedRecords As Boolean = False, Optional ByVal bLockInApprovalApprovedRecords As Boolean = False, Optional ByVal bUseElectronicSignature As Boolean = False, Optional ByVal bShowAdditionalDepartmentInformationInEmployee As Boolean = False, Optional ByVal bShowEmployeeNameWithCode As Boolean = False, Optional ByVal bShowDisableEmployeesInReport As Boolean = False, Optional ByVal intPasswordExpiryPeriod As Integer = 0, Optional ByVal intSessionTimeOut As Integer = 0, Optional ByVal gudPageSizeId As String = "", Optional ByVal gudCurrencySymbol As String = "", Optional ByVal strFromEmailAddress As String = "", Optional ByVal gudStandardandFormatId As String = "", Optional ByVal bShowCompanyOwnLogo As Boolean = False, Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As Date = #1/1/1900#, Optional ByVal dtCreationDate As Date = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As Date = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strPageSize As String = "", Optional ByVal strCurrencySymb As String = "", Optional ByVal strStandardandFormat As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "", Optional ByVal strfield() As String = Nothing, Optional ByVal strJoin() As String = Nothing) As DataTable

        ' The trailing space lets the column list or * be appended with no extra separator.
        Dim strSQL As String = " SELECT "
        ' Kept in its own variable so each condition can be written as table.column, which keeps
        ' column names unambiguous once strJoin brings in other tables.
        Dim strTable As String = objBaseRecordObject.GetTableName()
        ' Collects the WHERE conditions; if it is still empty at the end, no WHERE clause is
        ' written.
        Dim strCriteria As String = ""
        ' Nothing selects all columns; otherwise strfield supplies the column expressions exactly
        ' as given.
        If strfield Is Nothing Then
            strSQL &= " * FROM " & objBaseRecordObject.GetTableName()
        Else
            Dim i As Integer = 0
            For Each field In strfield
                ' The counter finds the last entry, which gets FROM instead of a trailing comma.
                ' For example, {"Name", "AccountId"} yields " SELECT Name, AccountId FROM "
                ' followed by the table name. An array with no entries adds neither columns nor
                ' FROM, so callers must pass at least one field.
                If i = strfield.Count - 1 Then
                    strSQL &= field & " FROM " & objBaseRecordObject.GetTableName()
                Else
                    strSQL &= field & ", "
                End If
                i += 1
            Next
        End If
        ' Join clauses are appended as given, after FROM and before WHERE, separated by single
        ' spaces. Each entry must therefore be a complete clause, such as a JOIN with its ON
        ' condition.
        If Not strJoin Is Nothing Then
            For Each joinstr In strJoin
                strSQL &= " " & joinstr
            Next
        End If
        ' Every filter block takes the same two steps: add " and " only if a condition is already
        ' present, then append the new condition. For gudGeneralPreferencesId "ab'c" the condition
        ' becomes " <table>.GeneralPreferencesId = 'ab''c'". The Replace doubles the quote so the
        ' value stays inside the SQL literal.
        If gudGeneralPreferencesId.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria += " " & strTable & ".GeneralPreferencesId = '" & gudGeneralPreferencesId.Replace("'", "''") & "'"
        End If
        ' Boolean filters act only when the argument is True, so the If expression always yields
        ' "1" here. Passing False means no filter at all, so rows with a flag turned off cannot be
        ' picked out through these arguments.
        If bEnablePasswordComplexity <> False Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria += " " & strTable & ".EnablePasswordComplexity = " & If(bEnablePasswordComplexity, "1", "0") & ""
        End If
        If bLockSubmittedRecords <> False Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria += " " & strTable & ".LockSubmittedRecords = " & If(bLockSubmittedRecords, "1", "0") & ""
        End If
        If bLockInApprovalApprovedRecords <> False Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria += " " & strTable & ".LockInApprovalApprovedRecords = " & If(bLockInApprovalApprovedRecords, "1", "0") & ""
        End If
        If bUseElectronicSignature <> False Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria += " " & strTable & ".UseElectronicSignature = " & If(bUseElectronicSignature, "1", "0") & ""
        End If
        If bShowAdditionalDepartmentInformationInEmployee <> False Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria += " " & strTable & ".ShowAdditionalDepartmentInformationInEmployee = " & If(bShowAdditionalDepartmentInformationInEmployee, "1", "0") & ""
        End If
        If bShowEmployeeNameWithCode <> False Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria += " " & strTable & ".ShowEmployeeNameWithCode = " & If(bShowEmployeeNameWithCode, "1", "0") & ""
        End If
        If bShowDisableEmployeesInReport <> False Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria += " " & strTable & ".ShowDisableEmployeesInReport = " & If(bShowDisableEmployeesInReport, "1", "0") & ""
        End If
        ' Numeric filters apply only to positive values. Zero or a negative number leaves the
        ' column unfiltered, so a stored 0 cannot be matched this way.
        If intPasswordExpiryPeriod > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria += " " & strTable & ".PasswordExpiryPeriod = " & intPasswordExpiryPeriod & ""
        End If
        If intSessionTimeOut > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria += " " & strTable & ".SessionTimeOut = " & intSessionTimeOut & ""
        End If
        ' Id filters compare the whole quoted value with =, unlike the LIKE-based email and name
        ' filters further down.
        If gudPageSizeId.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria += " " & strTable & ".PageSizeId = '" & gudPageSizeId.Replace("'", "''") & "'"
        End If
        If gudCurrencySymbol.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria += " " & strTable & ".CurrencySymbol = '" & gudCurrencySymbol.Replace("'", "''") & "'"
        End If
        ' Substring match: the value is wrapped in % on both sides, so "admin" matches any address
        ' that contains it anywhere.
        If strFromEmailAddress.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria += " " & strTable & ".FromEmailAddress like '%" & strFromEmailAddress.Replace("'", "''") & "%'"
        End If
        If gudStandardandFormatId.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria += " " & strTable & ".StandardandFormatId = '" & gudStandardandFormatId.Replace("'", "''") & "'"
        End If
        If bShowCompanyOwnLogo <> False Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria += " " & strTable & ".ShowCompanyOwnLogo = " & If(bShowCompanyOwnLogo, "1", "0") & ""
        End If
        If gudStatusId.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria += " " & strTable & ".StatusId = '" & gudStatusId.Replace("'", "''") & "'"
        End If
        ' Dates use 1/1/1900 to mean "unset", so that exact date can never be filtered on.
        ' Otherwise the text from Utilities.SqlDate is quoted and compared with =, so only an
        ' exact match passes.
        If dtStatusChangeDate <> #1/1/1900# Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria += " " & strTable & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If
        If dtCreationDate <> #1/1/1900# Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria += " " & strTable & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If
        If gudCreatedById.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria += " " & strTable & ".CreatedById = '" & gudCreatedById.Replace("'", "''") & "'"
        End If
        If dtModificationDate <> #1/1/1900# Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria += " " & strTable & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If
        If gudModifyById.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria += " " & strTable & ".ModifyById = '" & gudModifyById.Replace("'", "''") & "'"
        End If
        If gudAccountId.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria += " " & strTable & ".AccountId = '" & gudAccountId.Replace("'", "''") & "'"
        End If
        ' Name-based filters work through a lookup: the id column must be one of the ids whose
        ' Name in the related table contains the text. For example, "A4" keeps rows whose
        ' PageSizeId belongs to any page size with "A4" in its name.
        If strPageSize.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria += " " & strTable & ".PageSizeId in (Select PageSizeId from tblPageSize where Name like '%" & strPageSize.Replace("'", "''") & "%')"
        End If
        If strCurrencySymb.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria += " " & strTable & ".CurrencySymbId in (Select CurrencySymbId from tblCurrencySymb where Name like '%" & strCurrencySymb.Replace("'", "''") & "%')"
        End If
        If strStandardandFormat.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria += " " & strTable & ".StandardandFormatId in (Select StandardandFormatId from tblStandardandFormat where Name like '%" & strStandardandFormat.Replace("'", "''") & "%')"
        End If
        If strStatus.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria += " " & strTable & ".StatusId in (Select StatusId from tblStatus where Name like '%" & strStatus.Replace("'", "''") & "%')"
        End If
        If strAccount.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria += " " & strTable & ".AccountId in (Select AccountId from tblAccount where Name like '%" & strAccount.Replace("'", "''") & "%')"
        End If
        ' On by default, this adds a condition excluding rows whose StatusId equals one fixed
        ' identifier; pass False to include those rows. It is always added after every other
        ' filter.
        If bWithOutDelete = True Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria += " " & strTable & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If
        ' IIf adds " where" only when some condition exists. Because each condition starts with
        ' its own space, the result reads " where <table>.X = ...".
        strSQL = strSQL + IIf(strCriteria = "", "", " where") + strCriteria
        ' Descending CreationDate puts the most recently created row at index 0 of the result.
        strSQL += " ORDER BY " & strTable & ".CreationDate  DESC"
        ' Assigning to the function name sets the return value; only the first table of the
        ' DataSet is returned.
        GetGeneralPreferencesDataTable = GetDataSet(strSQL).Tables(0)
    End Function


    ''' <summary>
    ''' Uses the same filters and defaults as GetGeneralPreferencesDataTable but offers no column
    ''' selection or joins. The finished query goes to Search, and its result is returned as an
    ''' ArrayList.
    ''' </summary>
    Public Function GetGeneralPreferencess(Optional bWithOutDelete As Boolean = True, Optional ByVal gudGeneralPreferencesId As String = "", Optional ByVal bEnablePasswordComplexity As Boolean = False, Optional ByVal bLockSubmittedRecords As Boolean = False, Optional ByVal bLockInApprovalApprovedRecords As Boolean = False, Optional ByVal bUseElectronicSignature As Boolean = False, Optional ByVal bShowAdditionalDepartmentInformationInEmployee As Boolean = False, Optional ByVal bShowEmployeeNameWithCode As Boolean = False, Optional ByVal bShowDisableEmployeesInReport As Boolean = False, Optional ByVal intPasswordExpiryPeriod As Integer = 0, Optional ByVal intSessionTimeOut As Integer = 0, Optional ByVal gudPageSizeId As String = "", Optional ByVal gudCurrencySymbol As String = "", Optional ByVal strFromEmailAddress As String = "", Optional ByVal gudStandardandFormatId As String = "", Optional ByVal bShowCompanyOwnLogo As Boolean = False, Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As Date = #1/1/1900#, Optional ByVal dtCreationDate As Date = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As Date = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strPageSize As String = "", Optional ByVal strCurrencySymb As String = "", Optional ByVal strStandardandFormat As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "") As ArrayList

        ' Always selects every column of the one table, so the sub-select filters are the only way
        ' to filter on names held in related tables.
        Dim strSQL As String = " SELECT * FROM " + objBaseRecordObject.GetTableName()
        Dim strTable As String = objBaseRecordObject.GetTableName()
        Dim strCriteria As String = ""
        ' These filter blocks mirror those of GetGeneralPreferencesDataTable in order and text.
        ' Any change to one method's conditions must be repeated in the other, or the two methods
        ' will return different rows for the same arguments.
        If gudGeneralPreferencesId.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria += " " & strTable & ".GeneralPreferencesId = '" & gudGeneralPreferencesId.Replace("'", "''") & "'"
        End If
        If bEnablePasswordComplexity <> False Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria += " " & strTable & ".EnablePasswordComplexity = " & If(bEnablePasswordComplexity, "1", "0") & ""
        End If
        If bLockSubmittedRecords <> False Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria += " " & strTable & ".LockSubmittedRecords = " & If(bLockSubmittedRecords, "1", "0") & ""
        End If
        If bLockInApprovalApprovedRecords <> False Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria += " " & strTable & ".LockInApprovalApprovedRecords = " & If(bLockInApprovalApprovedRecords, "1", "0") & ""
        End If
        If bUseElectronicSignature <> False Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria += " " & strTable & ".UseElectronicSignature = " & If(bUseElectronicSignature, "1", "0") & ""
        End If
        If bShowAdditionalDepartmentInformationInEmployee <> False Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria += " " & strTable & ".ShowAdditionalDepartmentInformationInEmployee = " & If(bShowAdditionalDepartmentInformationInEmployee, "1", "0") & ""
        End If
        If bShowEmployeeNameWithCode <> False Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria += " " & strTable & ".ShowEmployeeNameWithCode = " & If(bShowEmployeeNameWithCode, "1", "0") & ""
        End If
        If bShowDisableEmployeesInReport <> False Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria += " " & strTable & ".ShowDisableEmployeesInReport = " & If(bShowDisableEmployeesInReport, "1", "0") & ""
        End If
        ' For both integer settings, the default 0 means the column is not filtered.
        If intPasswordExpiryPeriod > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria += " " & strTable & ".PasswordExpiryPeriod = " & intPasswordExpiryPeriod & ""
        End If
        If intSessionTimeOut > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria += " " & strTable & ".SessionTimeOut = " & intSessionTimeOut & ""
        End If
        If gudPageSizeId.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria += " " & strTable & ".PageSizeId = '" & gudPageSizeId.Replace("'", "''") & "'"
        End If
        If gudCurrencySymbol.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria += " " & strTable & ".CurrencySymbol = '" & gudCurrencySymbol.Replace("'", "''") & "'"
        End If
        If strFromEmailAddress.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria += " " & strTable & ".FromEmailAddress like '%" & strFromEmailAddress.Replace("'", "''") & "%'"
        End If
        If gudStandardandFormatId.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria += " " & strTable & ".StandardandFormatId = '" & gudStandardandFormatId.Replace("'", "''") & "'"
        End If
        If bShowCompanyOwnLogo <> False Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria += " " & strTable & ".ShowCompanyOwnLogo = " & If(bShowCompanyOwnLogo, "1", "0") & ""
        End If
        If gudStatusId.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria += " " & strTable & ".StatusId = '" & gudStatusId.Replace("'", "''") & "'"
        End If
        ' Each of the three date filters is skipped when its argument is left at 1/1/1900.
        If dtStatusChangeDate <> #1/1/1900# Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria += " " & strTable & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If
        If dtCreationDate <> #1/1/1900# Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria += " " & strTable & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If
        If gudCreatedById.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria += " " & strTable & ".CreatedById = '" & gudCreatedById.Replace("'", "''") & "'"
        End If
        If dtModificationDate <> #1/1/1900# Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria += " " & strTable & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If
        If gudModifyById.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria += " " & strTable & ".ModifyById = '" & gudModifyById.Replace("'", "''") & "'"
        End If
        If gudAccountId.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria += " " & strTable & ".AccountId = '" & gudAccountId.Replace("'", "''") & "'"
        End If
        ' These sub-selects read the lookup tables directly by their fixed names, independent of
        ' the table name supplied by the record object.
        If strPageSize.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria += " " & strTable & ".PageSizeId in (Select PageSizeId from tblPageSize where Name like '%" & strPageSize.Replace("'", "''") & "%')"
        End If
        If strCurrencySymb.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria += " " & strTable & ".CurrencySymbId in (Select CurrencySymbId from tblCurrencySymb where Name like '%" & strCurrencySymb.Replace("'", "''") & "%')"
        End If
        If strStandardandFormat.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria += " " & strTable & ".StandardandFormatId in (Select StandardandFormatId from tblStandardandFormat where Name like '%" & strStandardandFormat.Replace("'", "''") & "%')"
        End If
        If strStatus.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria += " " & strTable & ".StatusId in (Select StatusId from tblStatus where Name like '%" & strStatus.Replace("'", "''") & "%')"
        End If
        If strAccount.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria += " " & strTable & ".AccountId in (Select AccountId from tblAccount where Name like '%" & strAccount.Replace("'", "''") & "%')"
        End If
        ' Because this defaults to True, even a call with no arguments produces a WHERE clause.
        If bWithOutDelete = True Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria += " " & strTable & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If
        ' Only when every argument is at its default and bWithOutDelete is False does strCriteria
        ' stay empty, leaving the query with no WHERE and returning all rows.
        strSQL = strSQL + IIf(strCriteria = "", "", " where") + strCriteria
        strSQL += " ORDER BY " & strTable & ".CreationDate  DESC"
        ' Search receives the complete SQL text, ordered by CreationDate descending, and its
        ' result is returned unchanged.
        Return Search(strSQL)

    End Function


End Class
