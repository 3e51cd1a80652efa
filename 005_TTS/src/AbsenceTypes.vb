' Builds SQL SELECT statements against the absence-type table and runs them through the inherited
' BaseTable helpers. GetAbsenceTypeDataTable and GetAbsenceTypes apply the same filters in the
' same way. Each argument left at its default adds no condition, and the conditions are joined
' with " and ". Rows with the fixed status GUID are excluded unless bWithOutDelete is False, and
' the results are sorted by CreationDate, newest first. The first method returns a DataTable and
' can choose columns and add joins, while the second returns the ArrayList from Search. IDCheck
' uses Search to test whether an ID already exists for an account.
Option Explicit On

Imports System.Data
Imports System.Data.SqlClient


''' <summary>
''' Table-level collection for AbsenceType records. Every query here takes its table name from
''' objBaseRecordObject.GetTableName, which is inherited from BaseTable.
''' </summary>
Public Class AbsenceTypes
    Inherits BaseTable

    Public Sub New()
        MyBase.New(New AbsenceType)
    End Sub

    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a '...' SQL literal, so O'Brien
    ''' becomes O''Brien. Nothing is returned as Nothing, and an empty string stays empty.
    ''' </summary>
    Private Function SqlText(ByVal strValue As String) As String
        If strValue Is Nothing Then
            Return strValue
        End If
        Return strValue.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Returns the matching rows as a DataTable. String arguments filter only when they are
    ''' non-empty, intID only when it is above zero, and dates only when they are not 1/1/1900.
    ''' String arguments must be "" rather than Nothing, because their Length is read directly.
    ''' strfield replaces * with a column list, and strJoin supplies extra clauses that go after the
    ''' FROM table.
    ''' </summary>
    Public Function GetAbsenceTypeDataTable(Optional ByVal bWithOutDelete As Boolean = True,
                                                Optional ByVal gudAbsenceTypeId As String = "",
                                                Optional ByVal intID As Integer = 0,
                                                Optional ByVal strName As String = "",
                                                Optional ByVal gudStatusId As String = "",
                                                Optional ByVal dtStatusChangeDate As Date = #1/1/1900#,
                                                Optional ByVal dtCreationDate As Date = #1/1/1900#,
                                                Optional ByVal gudCreatedById As String = "",
                                                Optional ByVal dtModificationDate As Date = #1/1/1900#,
                                                Optional gudModifyById As String = "",
                                                Optional gudAccountId As String = "",
                                                Optional strStatus As String = "", Optional strAccount As String = "",
                                                Optional strfield() As String = Nothing,
                                                Optional strJoin() As String = Nothing) As DataTable
        Dim tblData As DataTable

        Dim strSql As String = " SELECT "
        Dim strTable As String = objBaseRecordObject.GetTableName
        Dim strWhere As String = ""


        ' Example: strfield = {"A.Name", "B.Code"} gives " SELECT A.Name, B.Code FROM T". FROM is
        ' attached only after the last item, so the array needs at least one element.
        If strfield Is Nothing Then
            strSql = strSql & " * FROM " & objBaseRecordObject.GetTableName
        Else
            Dim nCounter As Integer = 0
            For Each strItem As String In strfield
                If nCounter = strfield.Count - 1 Then
                    strSql = strSql & strItem & " FROM " & objBaseRecordObject.GetTableName
                Else
                    strSql = strSql & strItem & ", "
                End If

                nCounter += 1
            Next
        End If


        ' Each join item is appended as given, with a leading space, between the FROM table and
        ' the WHERE clause. It must therefore be a complete clause, with its own ON condition.
        If Not strJoin Is Nothing Then
            For Each strJoinItem As String In strJoin
                strSql = strSql & " " & strJoinItem
            Next
        End If

        ' Each filter adds " and " only when strWhere already holds a condition. Example: intID =
        ' 5 with strName = "Sick" gives " T.ID = 5 and  T.Name like '%Sick%'".
        If gudAbsenceTypeId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTable + ".AbsenceTypeId = '" + SqlText(gudAbsenceTypeId) + "'"
        End If
        ' The ID is written as a bare number without quotes, and zero or any negative value means
        ' no ID filter.
        If intID > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTable + ".ID = " + CStr(intID) + ""
        End If
        ' Substring match: the value is wrapped in % wildcards, so any % or _ inside it also acts
        ' as a wildcard.
        If strName.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTable + ".Name like '%" + SqlText(strName) + "%'"
        End If
        If gudStatusId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTable + ".StatusId = '" + SqlText(gudStatusId) + "'"
        End If
        ' The date is written as ISO 8601 text in the invariant culture, so any culture reads it the same.
        ' The match is exact, time part included. 1/1/1900 itself cannot be searched for,
        ' because it means no filter.
        If dtStatusChangeDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTable + ".StatusChangeDate = '" + Utilities.SqlDate(dtStatusChangeDate) + "'"
        End If
        If dtCreationDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTable + ".CreationDate = '" + Utilities.SqlDate(dtCreationDate) + "'"
        End If
        If gudCreatedById.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTable + ".CreatedById = '" + SqlText(gudCreatedById) + "'"
        End If
        If dtModificationDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTable + ".ModificationDate = '" + Utilities.SqlDate(dtModificationDate) + "'"
        End If
        If gudModifyById.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTable + ".ModifyById = '" + SqlText(gudModifyById) + "'"
        End If
        If gudAccountId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTable + ".AccountId = '" + SqlText(gudAccountId) + "'"
        End If
        ' strStatus and strAccount match on the Name of rows in tblStatus and tblAccount through
        ' subqueries. One such filter can therefore match several status or account ids.
        If strStatus.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTable + ".StatusId in (Select StatusId from tblStatus where Name like '%" + SqlText(strStatus) + "%')"
        End If
        If strAccount.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTable + ".AccountId in (Select AccountId from tblAccount where Name like '%" + SqlText(strAccount) + "%')"
        End If


        ' This condition is added last, so with bWithOutDelete True the WHERE clause is never
        ' empty. Passing False is the only way to get rows that carry this status GUID.
        If bWithOutDelete = True Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTable & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If

        ' strWhere begins with a space, so this yields " where T.ID = 5 ...". With no conditions
        ' at all, the WHERE keyword is left out.
        strSql = strSql + IIf(strWhere = "", "", " where") + strWhere
        strSql = strSql & " ORDER BY " & strTable & ".CreationDate  DESC"
        ' Only the first table of the DataSet returned by GetDataSet is used.
        tblData = GetDataSet(strSql).Tables(0)

        Return tblData
    End Function
    ''' <summary>
    ''' Same filters, defaults and ordering as GetAbsenceTypeDataTable, but it always selects * from
    ''' this table alone and returns Search's ArrayList. The two filter lists are built separately,
    ''' so a change to one must be repeated in the other.
    ''' </summary>
    Public Function GetAbsenceTypes(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudAbsenceTypeId As String = "", Optional ByVal intID As Integer = 0, Optional ByVal strName As String = "", Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As Date = #1/1/1900#, Optional ByVal dtCreationDate As Date = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As Date = #1/1/1900#, Optional gudModifyById As String = "", Optional gudAccountId As String = "", Optional strStatus As String = "", Optional strAccount As String = "") As ArrayList
        Dim strSql As String = " SELECT * FROM " + objBaseRecordObject.GetTableName()
        Dim strTable As String = objBaseRecordObject.GetTableName
        Dim strWhere As String = ""

        If gudAbsenceTypeId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTable + ".AbsenceTypeId = '" + SqlText(gudAbsenceTypeId) + "'"
        End If
        If intID > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTable + ".ID = " + CStr(intID) + ""
        End If
        If strName.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTable + ".Name like '%" + SqlText(strName) + "%'"
        End If
        If gudStatusId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTable + ".StatusId = '" + SqlText(gudStatusId) + "'"
        End If
        If dtStatusChangeDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTable + ".StatusChangeDate = '" + Utilities.SqlDate(dtStatusChangeDate) + "'"
        End If
        If dtCreationDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTable + ".CreationDate = '" + Utilities.SqlDate(dtCreationDate) + "'"
        End If
        If gudCreatedById.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTable + ".CreatedById = '" + SqlText(gudCreatedById) + "'"
        End If
        If dtModificationDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTable + ".ModificationDate = '" + Utilities.SqlDate(dtModificationDate) + "'"
        End If
        If gudModifyById.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTable + ".ModifyById = '" + SqlText(gudModifyById) + "'"
        End If
        If gudAccountId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTable + ".AccountId = '" + SqlText(gudAccountId) + "'"
        End If
        If strStatus.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTable + ".StatusId in (Select StatusId from tblStatus where Name like '%" + SqlText(strStatus) + "%')"
        End If
        If strAccount.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") + " " + strTable + ".AccountId in (Select AccountId from tblAccount where Name like '%" + SqlText(strAccount) + "%')"
        End If


        If bWithOutDelete = True Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTable & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If

        strSql = strSql + IIf(strWhere = "", "", " where") + strWhere
        strSql = strSql & " ORDER BY " & strTable & ".CreationDate  DESC"
        Return Search(strSql)
    End Function
    ''' <summary>
    ''' Returns True when at least one row has ID nID, belongs to strAccountId and lacks the fixed
    ''' status GUID. That status check cannot be turned off here. The same ID under another account
    ''' does not count.
    ''' </summary>
    Public Function IDCheck(ByVal nID As Integer, ByVal strAccountId As String) As Boolean
        Dim arrDevice As New ArrayList
        Dim strSQL As String

        strSQL = _
        " Select * from " + objBaseRecordObject.GetTableName + _
        " where ID = " + nID.ToString + " and statusId <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439' " & _
        " and AccountId = '" + SqlText(strAccountId.ToString) + "'"

        ' The list created above is replaced by Search's result, and only its Count is used.
        arrDevice = Me.Search(strSQL)
        If arrDevice.Count > 0 Then
            Return True
        End If
        Return False


    End Function

End Class
