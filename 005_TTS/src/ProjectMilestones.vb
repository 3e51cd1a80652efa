Imports System
Imports System.Data
Imports System.Collections
''' -----------------------------------------------------------------------------
''' <summary>
''' The ProjectMilestones class provides the business logic for the ProjectMilestones.
''' </summary>
''' <remarks>
''' </remarks>
''' <history>
''' </history>
''' -----------------------------------------------------------------------------
Public Class ProjectMilestones

    Inherits BaseTable
#Region " Constructors "

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Public constructor.
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Sub New()


        ' dummy property to populate instanace of ProjectMilestones
        MyBase.New(New ProjectMilestone())

    End Sub

#End Region
#Region " Public Methods "
    ''' <summary>
    ''' Builds one SELECT over the milestone table from whichever filters the caller sets and
    ''' returns the first table of the resulting DataSet. Each filter is skipped when it holds its
    ''' default: an empty string, an ID of 0 or less, or the date #1/1/1900#. So a call with no
    ''' arguments returns every row except those with the one fixed StatusId excluded by
    ''' bWithOutDelete.
    ''' </summary>
    Public Function GetProjectMilestoneDataTable(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudProjectMilestoneId As String = "", Optional ByVal intID As Integer = 0, Optional ByVal dtMilestoneDate As DateTime = #1/1/1900#, Optional ByVal strMilestoneDescription As String = "", Optional ByVal strComments As String = "", Optional ByVal bCompleted As Boolean = False, Optional ByVal gudProjectId As String = "", Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As DateTime = #1/1/1900#, Optional ByVal dtCreationDate As DateTime = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As DateTime = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strProject As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "", Optional ByVal strfield As String() = Nothing, Optional ByVal strJoin As String() = Nothing) As DataTable
        Dim dtTable As DataTable
        Dim strQuery As String
        strQuery = " SELECT "
        ' Every condition is prefixed with this table name, so column names stay unambiguous when
        ' strJoin brings in other tables that share them.
        Dim sTable As String = objBaseRecordObject.GetTableName()
        Dim sWhere As String = ""
        ' When strfield is Nothing every column is selected; otherwise the listed expressions are
        ' used verbatim in the select list.
        If strfield Is Nothing Then
            strQuery += " * FROM " + objBaseRecordObject.GetTableName()
        Else
            Dim k As Integer = 0
            ' k tracks the position so that only the last field is followed by the FROM clause and
            ' the earlier ones by a comma. For example, {"ID", "Comments"} gives " SELECT ID,
            ' Comments FROM " plus the table name.
            For Each sfield As String In strfield
                If k = strfield.Count - 1 Then
                    strQuery += sfield + " FROM " + objBaseRecordObject.GetTableName()
                Else
                    strQuery += sfield + ", "
                End If
                k = k + 1
            Next
        End If

        ' Join clauses are appended in order after FROM and before WHERE, each preceded by a space
        ' and otherwise unchanged, so each one must be a complete JOIN ... ON ... fragment.
        If strJoin IsNot Nothing Then
            For Each sJoin As String In strJoin
                strQuery += " " + sJoin
            Next
        End If

        ' Each filter adds " and " only when sWhere already holds a condition, so conditions join
        ' in the order of these blocks. For example, intID = 5 with gudProjectId = "abc" gives "
        ' T.ID = 5 and  T.ProjectId = 'abc'". String values have single quotes doubled so they
        ' stay inside the quoted literal.
        If gudProjectMilestoneId.Length > 0 Then
            sWhere += IIf(sWhere = "", "", " and ") + " " + sTable + ".ProjectMilestoneId = '" + gudProjectMilestoneId.Replace("'", "''") + "'"
        End If
        If intID > 0 Then
            sWhere += IIf(sWhere = "", "", " and ") + " " + sTable + ".ID = " + CStr(intID) + ""
        End If
        ' A date matches only when equal to the value Utilities.SqlDate produces, and #1/1/1900#
        ' means no date filter, so that exact date cannot be searched for.
        If dtMilestoneDate <> #1/1/1900# Then
            sWhere += IIf(sWhere = "", "", " and ") + " " + sTable + ".MilestoneDate = '" + Utilities.SqlDate(dtMilestoneDate) + "'"
        End If
        If strMilestoneDescription.Length > 0 Then
            ' Description and comments use LIKE with % on both sides, so any row containing the
            ' text matches.
            sWhere += IIf(sWhere = "", "", " and ") + " " + sTable + ".MilestoneDescription like '%" + strMilestoneDescription.Replace("'", "''") + "%'"
        End If
        If strComments.Length > 0 Then
            sWhere += IIf(sWhere = "", "", " and ") + " " + sTable + ".Comments like '%" + strComments.Replace("'", "''") + "%'"
        End If
        ' The Completed condition is added only when bCompleted is True, so passing False leaves
        ' Completed unfiltered rather than selecting rows that are not completed.
        If bCompleted = True Then
            sWhere += IIf(sWhere = "", "", " and ") + " " + sTable + ".Completed = " + CStr(bCompleted) + ""
        End If
        If gudProjectId.Length > 0 Then
            sWhere += IIf(sWhere = "", "", " and ") + " " + sTable + ".ProjectId = '" + gudProjectId.Replace("'", "''") + "'"
        End If
        If gudStatusId.Length > 0 Then
            sWhere += IIf(sWhere = "", "", " and ") + " " + sTable + ".StatusId = '" + gudStatusId.Replace("'", "''") + "'"
        End If
        If dtStatusChangeDate <> #1/1/1900# Then
            sWhere += IIf(sWhere = "", "", " and ") + " " + sTable + ".StatusChangeDate = '" + Utilities.SqlDate(dtStatusChangeDate) + "'"
        End If
        If dtCreationDate <> #1/1/1900# Then
            sWhere += IIf(sWhere = "", "", " and ") + " " + sTable + ".CreationDate = '" + Utilities.SqlDate(dtCreationDate) + "'"
        End If
        If gudCreatedById.Length > 0 Then
            sWhere += IIf(sWhere = "", "", " and ") + " " + sTable + ".CreatedById = '" + gudCreatedById.Replace("'", "''") + "'"
        End If
        If dtModificationDate <> #1/1/1900# Then
            sWhere += IIf(sWhere = "", "", " and ") + " " + sTable + ".ModificationDate = '" + Utilities.SqlDate(dtModificationDate) + "'"
        End If
        If gudModifyById.Length > 0 Then
            sWhere += IIf(sWhere = "", "", " and ") + " " + sTable + ".ModifyById = '" + gudModifyById.Replace("'", "''") + "'"
        End If
        If gudAccountId.Length > 0 Then
            sWhere += IIf(sWhere = "", "", " and ") + " " + sTable + ".AccountId = '" + gudAccountId.Replace("'", "''") + "'"
        End If
        If strProject.Length > 0 Then
            ' Project, status and account names are matched through subqueries on their lookup
            ' tables by partial name, and the result is compared against this table's foreign key,
            ' so several related rows can match at once.
            sWhere += IIf(sWhere = "", "", " and ") + " " + sTable + ".ProjectId in (Select ProjectId from tblProject where ProjectName like '%" + strProject.Replace("'", "''") + "%')"
        End If
        If strStatus.Length > 0 Then
            sWhere += IIf(sWhere = "", "", " and ") + " " + sTable + ".StatusId in (Select StatusId from tblStatus where Name like '%" + strStatus.Replace("'", "''") + "%')"
        End If
        If strAccount.Length > 0 Then
            sWhere += IIf(sWhere = "", "", " and ") + " " + sTable + ".AccountId in (Select AccountId from tblAccount where Name like '%" + strAccount.Replace("'", "''") + "%')"
        End If

        ' When bWithOutDelete is True, which is the default, rows whose StatusId equals this fixed
        ' GUID are left out, and this condition is always placed last.
        If bWithOutDelete Then
            sWhere += IIf(sWhere = "", "", " and ") + " " + sTable + ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If


        ' The keyword " where" is added only if at least one condition exists. It needs no
        ' trailing space because every condition starts with one.
        strQuery += IIf(sWhere = "", "", " where") + sWhere


        ' Newest rows come first. The sort always uses this table's CreationDate, even when a join
        ' is present.
        strQuery += " ORDER BY " + sTable + ".CreationDate  DESC"

        ' GetDataSet comes from BaseTable, and only its first table is returned.
        dtTable = GetDataSet(strQuery).Tables(0)

        Return dtTable
    End Function
    ''' <summary>
    ''' Uses the same filters and defaults as GetProjectMilestoneDataTable, but always selects every
    ''' column and applies no joins. The rows are returned as the ArrayList produced by
    ''' BaseTable.Search rather than as a DataTable.
    ''' </summary>
    Public Function GetProjectMilestones(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudProjectMilestoneId As String = "", Optional ByVal intID As Integer = 0, Optional ByVal dtMilestoneDate As DateTime = #1/1/1900#, Optional ByVal strMilestoneDescription As String = "", Optional ByVal strComments As String = "", Optional ByVal bCompleted As Boolean = False, Optional ByVal gudProjectId As String = "", Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As DateTime = #1/1/1900#, Optional ByVal dtCreationDate As DateTime = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As DateTime = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strProject As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "") As ArrayList

        Dim strQuery As String
        ' Unlike the DataTable variant, FROM is fixed here, because there is no field list or join
        ' to insert before it.
        strQuery = " SELECT * FROM " + objBaseRecordObject.GetTableName()

        Dim sTable As String = objBaseRecordObject.GetTableName()
        Dim sWhere As String = ""

        If gudProjectMilestoneId.Length > 0 Then
            sWhere += IIf(sWhere = "", "", " and ") + " " + sTable + ".ProjectMilestoneId = '" + gudProjectMilestoneId.Replace("'", "''") + "'"
        End If
        If intID > 0 Then
            sWhere += IIf(sWhere = "", "", " and ") + " " + sTable + ".ID = " + CStr(intID) + ""
        End If
        If dtMilestoneDate <> #1/1/1900# Then
            sWhere += IIf(sWhere = "", "", " and ") + " " + sTable + ".MilestoneDate = '" + Utilities.SqlDate(dtMilestoneDate) + "'"
        End If
        If strMilestoneDescription.Length > 0 Then
            sWhere += IIf(sWhere = "", "", " and ") + " " + sTable + ".MilestoneDescription like '%" + strMilestoneDescription.Replace("'", "''") + "%'"
        End If
        If strComments.Length > 0 Then
            sWhere += IIf(sWhere = "", "", " and ") + " " + sTable + ".Comments like '%" + strComments.Replace("'", "''") + "%'"
        End If
        If bCompleted = True Then
            sWhere += IIf(sWhere = "", "", " and ") + " " + sTable + ".Completed = " + CStr(bCompleted) + ""
        End If
        If gudProjectId.Length > 0 Then
            sWhere += IIf(sWhere = "", "", " and ") + " " + sTable + ".ProjectId = '" + gudProjectId.Replace("'", "''") + "'"
        End If
        If gudStatusId.Length > 0 Then
            sWhere += IIf(sWhere = "", "", " and ") + " " + sTable + ".StatusId = '" + gudStatusId.Replace("'", "''") + "'"
        End If
        If dtStatusChangeDate <> #1/1/1900# Then
            sWhere += IIf(sWhere = "", "", " and ") + " " + sTable + ".StatusChangeDate = '" + Utilities.SqlDate(dtStatusChangeDate) + "'"
        End If
        If dtCreationDate <> #1/1/1900# Then
            sWhere += IIf(sWhere = "", "", " and ") + " " + sTable + ".CreationDate = '" + Utilities.SqlDate(dtCreationDate) + "'"
        End If
        If gudCreatedById.Length > 0 Then
            sWhere += IIf(sWhere = "", "", " and ") + " " + sTable + ".CreatedById = '" + gudCreatedById.Replace("'", "''") + "'"
        End If
        If dtModificationDate <> #1/1/1900# Then
            sWhere += IIf(sWhere = "", "", " and ") + " " + sTable + ".ModificationDate = '" + Utilities.SqlDate(dtModificationDate) + "'"
        End If
        If gudModifyById.Length > 0 Then
            sWhere += IIf(sWhere = "", "", " and ") + " " + sTable + ".ModifyById = '" + gudModifyById.Replace("'", "''") + "'"
        End If
        If gudAccountId.Length > 0 Then
            sWhere += IIf(sWhere = "", "", " and ") + " " + sTable + ".AccountId = '" + gudAccountId.Replace("'", "''") + "'"
        End If
        If strProject.Length > 0 Then
            sWhere += IIf(sWhere = "", "", " and ") + " " + sTable + ".ProjectId in (Select ProjectId from tblProject where ProjectName like '%" + strProject.Replace("'", "''") + "%')"
        End If
        If strStatus.Length > 0 Then
            sWhere += IIf(sWhere = "", "", " and ") + " " + sTable + ".StatusId in (Select StatusId from tblStatus where Name like '%" + strStatus.Replace("'", "''") + "%')"
        End If
        If strAccount.Length > 0 Then
            sWhere += IIf(sWhere = "", "", " and ") + " " + sTable + ".AccountId in (Select AccountId from tblAccount where Name like '%" + strAccount.Replace("'", "''") + "%')"
        End If

        ' This has the same default exclusion of the fixed StatusId as in
        ' GetProjectMilestoneDataTable, added after all other conditions.
        If bWithOutDelete Then
            sWhere += IIf(sWhere = "", "", " and ") + " " + sTable + ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If

        strQuery += IIf(sWhere = "", "", " where") + sWhere

        strQuery += " ORDER BY " + sTable + ".CreationDate  DESC"

        ' Search runs the finished query and produces the list returned here. The ORDER BY is part
        ' of the SQL, so the order of the list follows CreationDate descending.
        Return Search(strQuery)
    End Function
    ''' <summary>
    ''' Returns True when at least one row has this ID within the given account and project and is
    ''' not in the fixed excluded status. The ID alone is not enough, because the same ID can appear
    ''' under other accounts or projects.
    ''' </summary>
    Public Function IDCheck(ByVal nID As Integer, ByVal strAccountId As String, ByVal strProjectId As String) As Boolean
        Dim alProjectMilestones As New ArrayList
        Dim strQuery As String
        ' The account and project values have single quotes doubled. nID is written as a plain
        ' number, because an Integer can't contain quotes.
        strQuery = " Select * from " + objBaseRecordObject.GetTableName() + " where ID = " + nID.ToString() + " and statusId <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'  and AccountId = '" + strAccountId.ToString().Replace("'", "''") + "' and ProjectId = '" + Replace(strProjectId, "'", "''") + "'"
        alProjectMilestones = Me.Search(strQuery)

        ' Any match counts, so duplicate IDs in the same project still give True.
        If alProjectMilestones.Count > 0 Then
            Return True
        Else : Return False
        End If
    End Function
    ''' <summary>
    ''' Returns the highest ID among the project's rows for the account, ignoring rows in the fixed
    ''' excluded status, or 0 when there are none. A caller can add 1 to get the next number. For
    ''' example, if the IDs are 1, 2 and 4, it returns 4.
    ''' </summary>
    Public Function IDCheck(ByVal strAccountId As String, ByVal strProjectId As String) As Integer
        Dim strQuery As String
        ' An aggregate with no GROUP BY always yields exactly one row. isnull turns the NULL that
        ' MAX gives for no matching rows into 0.
        strQuery = " Select isnull(MAX(ID),0) AS ID  from " + objBaseRecordObject.GetTableName() + " where projectId = '" + Replace(strProjectId, "'", "''") + "' and statusId <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'  and AccountId = '" + strAccountId.ToString().Replace("'", "''") + "'"
        ' Reading Rows(0) is valid because the aggregate query always returns one row. CInt never
        ' receives DBNull, because isnull has already replaced it with 0.
        Return CInt(GetDataSet(strQuery).Tables(0).Rows(0)("ID"))
    End Function

#End Region
End Class
