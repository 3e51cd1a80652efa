Imports System.Data.SqlClient
Imports System.Data

Public Class ProjectRoleBillingRateHistorys
    Inherits BaseTable

    Sub New()
        MyBase.New(New ProjectRoleBillingRateHistory)
    End Sub

    ''' <summary>
    ''' Makes a value fit inside a single-quoted SQL literal by doubling each apostrophe, so
    ''' "O'Brien" becomes "O''Brien"; Nothing becomes an empty string, so callers never get a null
    ''' back.
    ''' </summary>
    Private Shared Function SqlText(ByVal value As String) As String
        If value Is Nothing Then
            Return ""
        End If
        Return value.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Builds one SELECT from whichever optional filters differ from their defaults and returns the
    ''' first table of the result as a DataTable. Empty strings, zero rates and the 1/1/1900 date
    ''' all mean "no filter", so a rate of 0 or a date of 1/1/1900 can't be searched for. Set
    ''' filters are joined with AND, and rows come back ordered by CreationDate.
    ''' </summary>
    Public Overloads Function GetProjectRoleBillingRateHistoryDataTable(Optional bWithOutDelete As Boolean = True, Optional ByVal gudProjectRoleBillingRateHistoryId As String = "", Optional ByVal dcBillingRate As Decimal = 0, Optional ByVal dcEmployeeRate As Decimal = 0, Optional ByVal dtStartDate As Date = #1/1/1900#, Optional ByVal dtEnadDate As Date = #1/1/1900#, Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As Date = #1/1/1900#, Optional ByVal dtCreationDate As Date = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As Date = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "", Optional ByVal strfield() As String = Nothing, Optional ByVal strJoin() As String = Nothing, Optional ByVal gudProjectRoleId As String = "", Optional ByVal gudProjectId As String = "", Optional ByVal gudWorkTypeId As String = "") As DataTable
        Dim strSql, strWhereCluase, tableName As String
        Dim bFirst As Integer
        Dim objDataSet As DataSet
        Dim dt As DataTable

        strSql = " SELECT "
        tableName = objBaseRecordObject.GetTableName()
        strWhereCluase = ""
        ' With no field list the query selects every column. Otherwise the fields are separated by
        ' commas, and FROM is attached after the last one, which the counter detects when it
        ' reaches Count - 1.
        If strfield Is Nothing Then
            strSql += " * FROM " + objBaseRecordObject.GetTableName()
        Else
            bFirst = 0

            For Each str As String In strfield

                ' For fields {"A", "B"} the text becomes " SELECT A, B FROM " followed by the
                ' table name.
                If bFirst = strfield.Count - 1 Then
                    strSql += str & " FROM " & objBaseRecordObject.GetTableName()
                Else
                    strSql += str + ", "


                End If
                bFirst += 1
            Next
        End If


        ' Join clauses are appended verbatim after FROM and before WHERE. Each filter below is
        ' prefixed with the table name so its column stays unambiguous when joined tables share
        ' column names.
        If Not strJoin Is Nothing Then

            For Each str As String In strJoin
                strSql += " " & str
            Next

        End If

        ' Each filter uses the same pattern: " and " is added only when the clause already has
        ' text, so the first condition gets no leading connector.
        If gudProjectRoleBillingRateHistoryId.Length > 0 Then
            strWhereCluase += IIf(strWhereCluase = "", "", " and ") & " " & tableName & ".ProjectRoleBillingRateHistoryId = '" & SqlText(gudProjectRoleBillingRateHistoryId) & "'"
        End If
        If gudProjectId.Length > 0 Then
            strWhereCluase += IIf(strWhereCluase = "", "", " and ") & " " & tableName & ".ProjectId = '" & SqlText(gudProjectId) & "'"
        End If
        If gudWorkTypeId.Length > 0 Then
            strWhereCluase += IIf(strWhereCluase = "", "", " and ") & " " & tableName & ".WorkTypeId = '" & SqlText(gudWorkTypeId) & "'"
        End If
        If gudProjectRoleId.Length > 0 Then
            strWhereCluase += IIf(strWhereCluase = "", "", " and ") & " " & tableName & ".ProjectRoleId = '" & SqlText(gudProjectRoleId) & "'"
        End If
        ' Rate filters apply only to positive values. Zero or negative rates add no condition, and
        ' the number is formatted by Utilities.SqlNumber rather than quoted.
        If dcBillingRate > 0 Then
            strWhereCluase += IIf(strWhereCluase = "", "", " and ") & " " & tableName & ".BillingRate = " & Utilities.SqlNumber(dcBillingRate) & ""
        End If
        If dcEmployeeRate > 0 Then
            strWhereCluase += IIf(strWhereCluase = "", "", " and ") & " " & tableName & ".EmployeeRate = " & Utilities.SqlNumber(dcEmployeeRate) & ""
        End If
        ' Date filters are exact equality on the value produced by Utilities.SqlDate, wrapped in
        ' quotes. They are skipped while the date equals the 1/1/1900 default.
        If dtStartDate <> #1/1/1900# Then
            strWhereCluase += IIf(strWhereCluase = "", "", " and ") & " " & tableName & ".StartDate = '" & Utilities.SqlDate(dtStartDate) & "'"
        End If
        If dtEnadDate <> #1/1/1900# Then
            strWhereCluase += IIf(strWhereCluase = "", "", " and ") & " " & tableName & ".EnadDate = '" & Utilities.SqlDate(dtEnadDate) & "'"
        End If
        If gudStatusId.Length > 0 Then
            strWhereCluase += IIf(strWhereCluase = "", "", " and ") & " " & tableName & ".StatusId = '" & SqlText(gudStatusId) & "'"
        End If
        If dtStatusChangeDate <> #1/1/1900# Then
            strWhereCluase += IIf(strWhereCluase = "", "", " and ") & " " & tableName & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If
        If dtCreationDate <> #1/1/1900# Then
            strWhereCluase += IIf(strWhereCluase = "", "", " and ") & " " & tableName & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If
        If gudCreatedById.Length > 0 Then
            strWhereCluase += IIf(strWhereCluase = "", "", " and ") & " " & tableName & ".CreatedById = '" & SqlText(gudCreatedById) & "'"
        End If
        If dtModificationDate <> #1/1/1900# Then
            strWhereCluase += IIf(strWhereCluase = "", "", " and ") & " " & tableName & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If
        If gudModifyById.Length > 0 Then
            strWhereCluase += IIf(strWhereCluase = "", "", " and ") & " " & tableName & ".ModifyById = '" & SqlText(gudModifyById) & "'"
        End If
        If gudAccountId.Length > 0 Then
            strWhereCluase += IIf(strWhereCluase = "", "", " and ") & " " & tableName & ".AccountId = '" & SqlText(gudAccountId) & "'"
        End If
        ' The status and account name filters are substring matches. "%text%" keeps rows whose
        ' StatusId or AccountId belongs to any tblStatus or tblAccount row whose Name contains the
        ' text.
        If strStatus.Length > 0 Then
            strWhereCluase += IIf(strWhereCluase = "", "", " and ") & " " & tableName & ".StatusId in (Select StatusId from tblStatus where Name like '%" & SqlText(strStatus) & "%')"
        End If
        If strAccount.Length > 0 Then
            strWhereCluase += IIf(strWhereCluase = "", "", " and ") & " " & tableName & ".AccountId in (Select AccountId from tblAccount where Name like '%" & SqlText(strAccount) & "%')"
        End If
        ' When bWithOutDelete is True, which is the default, rows whose StatusId equals this fixed
        ' GUID are excluded, and this condition always comes last.
        If bWithOutDelete = True Then
            strWhereCluase += IIf(strWhereCluase = "", "", " and ")
            strWhereCluase += " " & tableName & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If
        ' WHERE is added only if some condition exists. For example, gudProjectId "P1" with the
        ' default bWithOutDelete gives " where  T.ProjectId = 'P1' and  T.StatusId  <> '…'", where
        ' T is the table name.
        strSql += IIf(strWhereCluase = "", "", " where") + strWhereCluase
        strSql += " ORDER BY " & tableName & ".CreationDate "

        objDataSet = GetDataSet(strSql)
        dt = objDataSet.Tables(0)
        Return dt


    End Function
    ''' <summary>
    ''' Returns the rate rows that are in force on dtBetweenDate for one project, work type and
    ''' employee, newest CreationDate first, as the ArrayList that Search produces. Rows with the
    ''' excluded StatusId GUID are left out.
    ''' </summary>
    Public Overloads Function GetProjectRoleBillingRateHistorys(strProjectId As String, strWorkTypeId As String, strEmployeeId As String, dtBetweenDate As DateTime) As ArrayList
        Dim Strsql As String
        Strsql = "select  * from  tblProjectRoleBillingRateHistory where ProjectId = '" & SqlText(strProjectId) & "' and WorkTypeId = '" & SqlText(strWorkTypeId) & "' and  StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"

        ' The date range is inclusive at both ends. A row starting 1 March and ending 31 March
        ' matches a dtBetweenDate of 1 March, 15 March or 31 March.
        Strsql = Strsql & " and StartDate <= '" & Utilities.SqlDate(dtBetweenDate) & "' and  EnadDate >= '" & Utilities.SqlDate(dtBetweenDate) & "'"

        If strWorkTypeId <> "00000000-0000-0000-0000-000000000000" Then

            Strsql = Strsql & " and WorkTypeId = '" & SqlText(strWorkTypeId) & "'"
        End If
        ' A role counts only if tblProjectRoleEmployee links it to this employee on the same
        ' project with Selected = 1 and a StatusId other than the excluded GUID. The closing
        ' parenthesis of this subquery is written on the next line, so the two lines must stay
        ' together.
        Strsql = Strsql & " and ProjectRoleId in (select ProjectRoleId from tblProjectRoleEmployee where StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439' and  Selected =1 and  ProjectId = '" & SqlText(strProjectId) & "'"
        Strsql = Strsql & " and  EmployeeId = '" & SqlText(strEmployeeId) & "') ORDER BY CreationDate DESC"


        Return Search(Strsql)

    End Function

    ''' <summary>
    ''' Applies the same filter rules as the DataTable builder above, but always selects every
    ''' column with no joins, and returns the rows through Search as an ArrayList instead of a
    ''' DataTable.
    ''' </summary>
    Public Overloads Function GetProjectRoleBillingRateHistorys(Optional bWithOutDelete As Boolean = True, Optional ByVal gudProjectRoleBillingRateHistoryId As String = "", Optional ByVal dcBillingRate As Decimal = 0, Optional ByVal dcEmployeeRate As Decimal = 0, Optional ByVal dtStartDate As Date = #1/1/1900#, Optional ByVal dtEnadDate As Date = #1/1/1900#, Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As Date = #1/1/1900#, Optional ByVal dtCreationDate As Date = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As Date = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "", Optional ByVal gudProjectRoleId As String = "", Optional ByVal gudProjectId As String = "", Optional ByVal gudWorkTypeId As String = "") As ArrayList

        Dim strSql, strWhereCluase, tableName As String

        strSql = " SELECT * FROM " + objBaseRecordObject.GetTableName()
        tableName = objBaseRecordObject.GetTableName()
        strWhereCluase = ""

        ' Conditions are added in the same order as in the DataTable builder, so both methods
        ' produce the same WHERE text for the same arguments.
        If gudProjectRoleBillingRateHistoryId.Length > 0 Then
            strWhereCluase += IIf(strWhereCluase = "", "", " and ") & " " & tableName & ".ProjectRoleBillingRateHistoryId = '" & SqlText(gudProjectRoleBillingRateHistoryId) & "'"

        End If
        If gudProjectId.Length > 0 Then
            strWhereCluase += IIf(strWhereCluase = "", "", " and ") & " " & tableName & ".ProjectId = '" & SqlText(gudProjectId) & "'"
        End If
        If gudWorkTypeId.Length > 0 Then
            strWhereCluase += IIf(strWhereCluase = "", "", " and ") & " " & tableName & ".WorkTypeId = '" & SqlText(gudWorkTypeId) & "'"
        End If
        If gudProjectRoleId.Length > 0 Then
            strWhereCluase += IIf(strWhereCluase = "", "", " and ") & " " & tableName & ".ProjectRoleId = '" & SqlText(gudProjectRoleId) & "'"
        End If
        If dcBillingRate > 0 Then
            strWhereCluase += IIf(strWhereCluase = "", "", " and ") & " " & tableName & ".BillingRate = " & Utilities.SqlNumber(dcBillingRate) & ""
        End If
        If dcEmployeeRate > 0 Then
            strWhereCluase += IIf(strWhereCluase = "", "", " and ") & " " & tableName & ".EmployeeRate = " & Utilities.SqlNumber(dcEmployeeRate) & ""
        End If
        If dtStartDate <> #1/1/1900# Then
            strWhereCluase += IIf(strWhereCluase = "", "", " and ") & " " & tableName & ".StartDate = '" & Utilities.SqlDate(dtStartDate) & "'"
        End If
        If dtEnadDate <> #1/1/1900# Then
            strWhereCluase += IIf(strWhereCluase = "", "", " and ") & " " & tableName & ".EnadDate = '" & Utilities.SqlDate(dtEnadDate) & "'"
        End If
        If gudStatusId.Length > 0 Then
            strWhereCluase += IIf(strWhereCluase = "", "", " and ") & " " & tableName & ".StatusId = '" & SqlText(gudStatusId) & "'"
        End If
        If dtStatusChangeDate <> #1/1/1900# Then
            strWhereCluase += IIf(strWhereCluase = "", "", " and ") & " " & tableName & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If
        If dtCreationDate <> #1/1/1900# Then
            strWhereCluase += IIf(strWhereCluase = "", "", " and ") & " " & tableName & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If
        If gudCreatedById.Length > 0 Then
            strWhereCluase += IIf(strWhereCluase = "", "", " and ") & " " & tableName & ".CreatedById = '" & SqlText(gudCreatedById) & "'"
        End If
        If dtModificationDate <> #1/1/1900# Then
            strWhereCluase += IIf(strWhereCluase = "", "", " and ") & " " & tableName & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If
        If gudModifyById.Length > 0 Then
            strWhereCluase += IIf(strWhereCluase = "", "", " and ") & " " & tableName & ".ModifyById = '" & SqlText(gudModifyById) & "'"
        End If
        If gudAccountId.Length > 0 Then
            strWhereCluase += IIf(strWhereCluase = "", "", " and ") & " " & tableName & ".AccountId = '" & SqlText(gudAccountId) & "'"
        End If
        If strStatus.Length > 0 Then
            strWhereCluase += IIf(strWhereCluase = "", "", " and ") & " " & tableName & ".StatusId in (Select StatusId from tblStatus where Name like '%" & SqlText(strStatus) & "%')"
        End If
        If strAccount.Length > 0 Then
            strWhereCluase += IIf(strWhereCluase = "", "", " and ") & " " & tableName & ".AccountId in (Select AccountId from tblAccount where Name like '%" & SqlText(strAccount) & "%')"
        End If
        ' Leaving bWithOutDelete at True adds the fixed StatusId exclusion. Passing False returns
        ' rows with that status as well.
        If bWithOutDelete = True Then
            strWhereCluase += IIf(strWhereCluase = "", "", " and ")
            strWhereCluase += " " & tableName & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If
        ' Without any condition the query returns every row of the table. Ordering by CreationDate
        ' keeps the oldest entries first.
        strSql += IIf(strWhereCluase = "", "", " where") + strWhereCluase
        strSql += " ORDER BY " & tableName & ".CreationDate "
        Return Search(strSql)
    End Function

End Class
