Imports System.Data.SqlClient

''' <summary>
''' Hands a new BillingType to BaseTable's constructor. Both query methods below take their table
''' name from objBaseRecordObject.GetTableName(), so every column filter is prefixed with that name.
''' </summary>
Public Class BillingTypes
    Inherits BaseTable

    Public Sub New()
        MyBase.New(New BillingType)
    End Sub

    ''' <summary>
    ''' Builds one SELECT from optional filters and returns the first table of the resulting
    ''' DataSet. An empty string, or the date 1/1/1900, means "no filter" for that argument, and
    ''' every filter that is supplied is joined with AND. strfield picks the columns, or all columns
    ''' when it is Nothing. Each strJoin item is appended as written after the FROM part, so columns
    ''' from joined tables can be named in strfield.
    ''' </summary>
    Public Function GetBillingTypeDataTable(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudBillingTypeId As String = "", Optional ByVal strName As String = "", Optional ByVal gudBillingCategoryId As String = "", Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As Date = #1/1/1900#, Optional ByVal dtCreationDate As Date = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As Date = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strBillingCategory As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "", Optional ByVal strfield As String() = Nothing, Optional ByVal strJoin As String() = Nothing) As DataTable
        Dim strSelect As String = " SELECT "
        Dim strTableName As String = objBaseRecordObject.GetTableName()
        Dim strWhereClause As String = ""
        If strfield Is Nothing Then
            strSelect = strSelect & " * FROM " & objBaseRecordObject.GetTableName()
        Else
            Dim iCount As Integer = 0
            ' Each column is followed by ", " except the last, which is followed by " FROM " and
            ' the table name. For example, {"Name", "StatusId"} with table tblX gives " SELECT
            ' Name, StatusId FROM tblX". An empty but non-Nothing array adds neither columns nor
            ' FROM.
            For Each strFeildItem In strfield
                ' The item count is recomputed on every pass and compared with the running index,
                ' so only the final item takes the FROM branch.
                If iCount = Linq.Enumerable.Count(strfield) - 1 Then
                    strSelect = strSelect & strFeildItem & " FROM " & objBaseRecordObject.GetTableName()
                Else
                    strSelect = strSelect & strFeildItem & ", "
                End If
                iCount = iCount + 1
            Next
        End If
        If Not strJoin Is Nothing Then
            ' Join fragments are separated by single spaces only, so each one must be a complete
            ' clause with its own ON condition. They come before WHERE and ORDER BY.
            For Each strJoinItem In strJoin
                strSelect = strSelect & " " & strJoinItem
            Next
        End If
        ' Each filter adds " and " only when the clause already holds a condition, so the first
        ' condition starts with a space and has no connector. Single quotes in the value are
        ' doubled so the text stays inside its quoted SQL literal, and id values are compared as
        ' quoted strings.
        If gudBillingTypeId.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & strTableName & ".BillingTypeId = '" & gudBillingTypeId.Replace("'", "''") & "'"
        End If
        If strName.Length > 0 Then
            ' A LIKE with % on both sides is a contains match. For example, "Rate" matches "Hourly
            ' Rate" as well as "Rate".
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & strTableName & ".Name like '%" & strName.Replace("'", "''") & "%'"
        End If
        If gudBillingCategoryId.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & strTableName & ".BillingCategoryId = '" & gudBillingCategoryId.Replace("'", "''") & "'"
        End If
        If gudStatusId.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & strTableName & ".StatusId = '" & gudStatusId.Replace("'", "''") & "'"
        End If
        ' Dates are compared for exact equality, using the text from Utilities.SqlDate. Because
        ' 1/1/1900 marks "no filter", that date itself can never be searched for.
        If dtStatusChangeDate <> #1/1/1900# Then
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & strTableName & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If
        If dtCreationDate <> #1/1/1900# Then
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & strTableName & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If
        If gudCreatedById.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & strTableName & ".CreatedById = '" & gudCreatedById.Replace("'", "''") & "'"
        End If
        If dtModificationDate <> #1/1/1900# Then
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & strTableName & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If
        If gudModifyById.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & strTableName & ".ModifyById = '" & gudModifyById.Replace("'", "''") & "'"
        End If
        If gudAccountId.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & strTableName & ".AccountId = '" & gudAccountId.Replace("'", "''") & "'"
        End If
        If strBillingCategory.Length > 0 Then
            ' This filter and the status and account filters below match by name through a
            ' subquery on the lookup table. They can be combined with the matching id filter, and
            ' both must then hold.
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & strTableName & ".BillingCategoryId in (Select BillingCategoryId from tblBillingCategory where Name like '%" & strBillingCategory.Replace("'", "''") & "%')"
        End If
        If strStatus.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & strTableName & ".StatusId in (Select StatusId from tblStatus where Name like '%" & strStatus.Replace("'", "''") & "%')"
        End If
        If strAccount.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & strTableName & ".AccountId in (Select AccountId from tblAccount where Name like '%" & strAccount.Replace("'", "''") & "%')"
        End If
        ' On by default. It adds a condition that excludes rows whose StatusId equals this fixed
        ' GUID, even when no other filter is given. Because it comes last, it is ANDed with all
        ' the other conditions.
        If bWithOutDelete Then
            strWhereClause += IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause & " " & strTableName & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If
        ' " where" is added only if at least one condition exists. The conditions already begin
        ' with a space, so the SQL stays well formed.
        strSelect = strSelect & IIf(strWhereClause = "", "", " where") & strWhereClause
        ' Newest records come first. The column is qualified with the table name so joins that
        ' also have a CreationDate do not make it ambiguous.
        strSelect = strSelect & " ORDER BY " & strTableName & ".CreationDate  DESC"

        ' Only the first result table is returned, so any extra result sets from the statement are
        ' ignored.
        Dim dsResult As DataSet = GetDataSet(strSelect)
        GetBillingTypeDataTable = dsResult.Tables(0)
    End Function
    ''' <summary>
    ''' Builds the same WHERE and ORDER BY as GetBillingTypeDataTable, but always selects * with no
    ''' joins and returns the ArrayList from BaseTable's Search. A change to one filter must be made
    ''' in both methods for them to return the same rows.
    ''' </summary>
    Public Function GetBillingTypes(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudBillingTypeId As String = "", Optional ByVal strName As String = "", Optional ByVal gudBillingCategoryId As String = "", Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As Date = #1/1/1900#, Optional ByVal dtCreationDate As Date = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As Date = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strBillingCategory As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "") As ArrayList
        Dim strSelect As String = " SELECT * FROM " & objBaseRecordObject.GetTableName()
        Dim strTableName As String = objBaseRecordObject.GetTableName()
        Dim strWhereClause As String = ""
        If gudBillingTypeId.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & strTableName & ".BillingTypeId = '" & gudBillingTypeId.Replace("'", "''") & "'"
        End If
        If strName.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & strTableName & ".Name like '%" & strName.Replace("'", "''") & "%'"
        End If
        If gudBillingCategoryId.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & strTableName & ".BillingCategoryId = '" & gudBillingCategoryId.Replace("'", "''") & "'"
        End If
        If gudStatusId.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & strTableName & ".StatusId = '" & gudStatusId.Replace("'", "''") & "'"
        End If
        If dtStatusChangeDate <> #1/1/1900# Then
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & strTableName & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If
        If dtCreationDate <> #1/1/1900# Then
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & strTableName & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If
        If gudCreatedById.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & strTableName & ".CreatedById = '" & gudCreatedById.Replace("'", "''") & "'"
        End If
        If dtModificationDate <> #1/1/1900# Then
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & strTableName & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If
        If gudModifyById.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & strTableName & ".ModifyById = '" & gudModifyById.Replace("'", "''") & "'"
        End If
        If gudAccountId.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & strTableName & ".AccountId = '" & gudAccountId.Replace("'", "''") & "'"
        End If
        If strBillingCategory.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & strTableName & ".BillingCategoryId in (Select BillingCategoryId from tblBillingCategory where Name like '%" & strBillingCategory.Replace("'", "''") & "%')"
        End If
        If strStatus.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & strTableName & ".StatusId in (Select StatusId from tblStatus where Name like '%" & strStatus.Replace("'", "''") & "%')"
        End If
        If strAccount.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ") & " " & strTableName & ".AccountId in (Select AccountId from tblAccount where Name like '%" & strAccount.Replace("'", "''") & "%')"
        End If
        If bWithOutDelete Then
            strWhereClause += IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause & " " & strTableName & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If
        strSelect = strSelect & IIf(strWhereClause = "", "", " where") & strWhereClause
        strSelect = strSelect & " ORDER BY " & strTableName & ".CreationDate  DESC"
        ' The whole SQL text, not the DataSet, is passed to Search, so BaseTable runs the query
        ' and builds the list.
        GetBillingTypes = Me.Search(strSelect)
    End Function
End Class
