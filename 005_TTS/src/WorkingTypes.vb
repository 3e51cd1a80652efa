Imports System.Data.SqlClient

''' <summary>
''' Query class for working types; the WorkingType given to the base constructor supplies the table
''' name that every SQL statement here is built from.
''' </summary>
Public Class WorkingTypes
    Inherits BaseTable

#Region "Constructor"

    Public Sub New()
        MyBase.New(New WorkingType)
    End Sub

#End Region

#Region "Public Methods Which returns a DataTable"

    ''' <summary>
    ''' Builds the SELECT text from optional parts: column list, join clauses, then one AND-ed
    ''' clause for each filter not left at its unset value ("" for strings, 0 for integers, 1/1/1900
    ''' for dates). For example, with table T, intID=5, strCode="AB" and the other filters left at
    ''' their defaults, the text is " SELECT * FROM T where T.ID = 5 and  T.Code like '%AB%' and
    ''' T.StatusId  &lt;&gt; '…' ORDER BY T.CreationDate  DESC".
    ''' </summary>
    Public Function GetWorkingTypeDataTable(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudWorkingTypeId As String = "", Optional ByVal intID As Int32 = 0, Optional ByVal strCode As String = "", Optional ByVal strName As String = "", Optional ByVal intSortOrder As Int32 = 0, Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As DateTime = #1/1/1900#, Optional ByVal dtCreationDate As DateTime = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As DateTime = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "", Optional ByVal strfield() As String = Nothing, Optional ByVal strJoin() As String = Nothing) As DataTable

        Dim strSQL As String = " SELECT "
        Dim strTableName As String = objBaseRecordObject.GetTableName
        Dim strCriteria As String = ""

        Dim i As Integer
        Dim strvalue As String
        Dim strJoinvalue As String

        ' Every column except the last is followed by ", "; the last is followed by " FROM " and
        ' the table. So {"ID","Name"} gives " SELECT ID, Name FROM T".
        If strfield Is Nothing Then
            strSQL += " * FROM " + objBaseRecordObject.GetTableName
        Else
            i = 0
            For Each strvalue In strfield
                If i = strfield.Count - 1 Then
                    strSQL += strvalue + " FROM " + objBaseRecordObject.GetTableName
                Else
                    strSQL += strvalue + ", "
                End If

                i = i + 1
            Next
        End If

        ' Join clauses are appended exactly as given, after FROM and before WHERE, so they can
        ' refer to the main table by its name.
        If strJoin IsNot Nothing Then
            For Each strJoinvalue In strJoin
                strSQL += " " + strJoinvalue
            Next
        End If

        ' Each clause is prefixed with " and " only when criteria already exist, so the first
        ' clause never starts with "and".
        If gudWorkingTypeId.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".WorkingTypeId = '" + EscapeSql(gudWorkingTypeId) + "'"
        End If

        ' Because the unset test is "> 0", rows with an ID of zero or below cannot be filtered for
        ' by ID.
        If intID > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".ID = " + CStr(intID) + ""
        End If

        ' Code and Name use substring LIKE matches. Quotes are doubled, but % and _ typed by the
        ' caller still act as wildcards.
        If strCode.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".Code like '%" + EscapeSql(strCode) + "%'"
        End If

        If strName.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".Name like '%" + EscapeSql(strName) + "%'"
        End If

        If intSortOrder > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".SortOrder = " + CStr(intSortOrder) + ""
        End If

        If gudStatusId.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".StatusId = '" + EscapeSql(gudStatusId) + "'"
        End If

        ' Dates must match exactly as formatted by Utilities.SqlDate. Since 1/1/1900 means "no
        ' filter", that date itself can never be searched for.
        If dtStatusChangeDate <> #1/1/1900# Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".StatusChangeDate = '" + Utilities.SqlDate(dtStatusChangeDate) + "'"
        End If

        If dtCreationDate <> #1/1/1900# Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".CreationDate = '" + Utilities.SqlDate(dtCreationDate) + "'"
        End If

        If gudCreatedById.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".CreatedById = '" + EscapeSql(gudCreatedById) + "'"
        End If

        If dtModificationDate <> #1/1/1900# Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".ModificationDate = '" + Utilities.SqlDate(dtModificationDate) + "'"
        End If

        If gudModifyById.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".ModifyById = '" + EscapeSql(gudModifyById) + "'"
        End If

        If gudAccountId.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".AccountId = '" + EscapeSql(gudAccountId) + "'"
        End If

        ' Status and account are matched by name through subqueries on tblStatus and tblAccount,
        ' so "act" matches any name containing it.
        If strStatus.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".StatusId in (Select StatusId from tblStatus where Name like '%" + EscapeSql(strStatus) + "%')"
        End If

        If strAccount.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".AccountId in (Select AccountId from tblAccount where Name like '%" + EscapeSql(strAccount) + "%')"
        End If

        ' With the default True, rows with this fixed StatusId are excluded. The clause is AND-ed
        ' with the rest, so passing that same GUID as gudStatusId returns no rows unless
        ' bWithOutDelete is False.
        If bWithOutDelete Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria += " " + strTableName + ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If

        ' " where" has no trailing space, but every clause begins with a space, so the SQL still
        ' parses.
        strSQL += IIf(strCriteria = "", "", " where") + strCriteria
        ' Results are always ordered newest CreationDate first.
        strSQL += " ORDER BY " + strTableName + ".CreationDate  DESC"

        ' Only the first table of the returned DataSet is used.
        GetWorkingTypeDataTable = GetDataSet(strSQL).Tables(0)
    End Function

#End Region

#Region "Public Methods which return ArrayList"

    ''' <summary>
    ''' Uses the same filters, unset values and ordering as GetWorkingTypeDataTable, without the
    ''' column and join options. It always selects every column and returns the ArrayList that
    ''' Search builds from the rows.
    ''' </summary>
    Public Function GetWorkingTypes(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudWorkingTypeId As String = "", Optional ByVal intID As Int32 = 0, Optional ByVal strCode As String = "", Optional ByVal strName As String = "", Optional ByVal intSortOrder As Int32 = 0, Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As DateTime = #1/1/1900#, Optional ByVal dtCreationDate As DateTime = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As DateTime = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "") As ArrayList

        Dim strSQL As String = " SELECT * FROM " + objBaseRecordObject.GetTableName
        Dim strTableName As String = objBaseRecordObject.GetTableName
        Dim strCriteria As String = ""

        If gudWorkingTypeId.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".WorkingTypeId = '" + EscapeSql(gudWorkingTypeId) + "'"
        End If

        If intID > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".ID = " + CStr(intID) + ""
        End If

        If strCode.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".Code like '%" + EscapeSql(strCode) + "%'"
        End If

        If strName.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".Name like '%" + EscapeSql(strName) + "%'"
        End If

        If intSortOrder > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".SortOrder = " + CStr(intSortOrder) + ""
        End If

        If gudStatusId.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".StatusId = '" + EscapeSql(gudStatusId) + "'"
        End If

        If dtStatusChangeDate <> #1/1/1900# Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".StatusChangeDate = '" + Utilities.SqlDate(dtStatusChangeDate) + "'"
        End If

        If dtCreationDate <> #1/1/1900# Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".CreationDate = '" + Utilities.SqlDate(dtCreationDate) + "'"
        End If

        If gudCreatedById.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".CreatedById = '" + EscapeSql(gudCreatedById) + "'"
        End If

        If dtModificationDate <> #1/1/1900# Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".ModificationDate = '" + Utilities.SqlDate(dtModificationDate) + "'"
        End If

        If gudModifyById.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".ModifyById = '" + EscapeSql(gudModifyById) + "'"
        End If
        If gudAccountId.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".AccountId = '" + EscapeSql(gudAccountId) + "'"
        End If
        If strStatus.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".StatusId in (Select StatusId from tblStatus where Name like '%" + EscapeSql(strStatus) + "%')"
        End If
        If strAccount.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ") + " " + strTableName + ".AccountId in (Select AccountId from tblAccount where Name like '%" + EscapeSql(strAccount) + "%')"
        End If
        If bWithOutDelete Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria += " " + strTableName + ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If

        strSQL += IIf(strCriteria = "", "", " where") + strCriteria
        strSQL += " ORDER BY " + strTableName + ".CreationDate  DESC"

        GetWorkingTypes = Search(strSQL)

    End Function
#End Region
#Region "User Defined Functions"
    ''' <summary>
    ''' Returns True when at least one row in the given account has this ID, ignoring rows with the
    ''' fixed excluded StatusId; ID 4 in an account whose rows have IDs 3 and 4 gives True.
    ''' </summary>
    Public Function IDCheck(ByVal nID As Integer, ByVal strAccountId As String) As Boolean
        Dim alWorkingType As New ArrayList
        Dim strSQL As String = " Select * from " + objBaseRecordObject.GetTableName + " where ID = " + nID.ToString + " and statusId <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'  and AccountId = '" + EscapeSql(strAccountId.ToString) + "'"
        alWorkingType = Search(strSQL)
        If alWorkingType.Count > 0 Then
            Return True
        End If
        Return False
    End Function

    Public Function IDCheck(ByVal strAccountId As String) As Integer
        ' isnull makes an account with no qualifying rows give 0 rather than NULL. For IDs 3 and 7
        ' the result is 7; for none it is 0.
        Dim strSQL As String = " Select isnull(MAX(ID),0) AS ID  from " + objBaseRecordObject.GetTableName + " where statusId <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'  and AccountId = '" + EscapeSql(strAccountId.ToString) + "'"
        ' The row is always present because an aggregate without GROUP BY yields one row; the
        ' Object item is converted to Integer on return.
        Return GetDataSet(strSQL).Tables(0).Rows(0).Item("ID")
    End Function

    ''' <summary>
    ''' Doubles each single quote so the value stays inside a quoted SQL literal: O'Brien becomes
    ''' O''Brien. A Nothing argument throws, because Replace is called on it.
    ''' </summary>
    Private Shared Function EscapeSql(ByVal strValue As String) As String
        Return strValue.Replace("'", "''")
    End Function

#End Region
End Class
