Imports System.Data.SqlClient

''' <summary>
''' Hands a new ProjectBillingType record to the base constructor; every query below takes its table
''' name, and the delete also takes its key column, from objBaseRecordObject rather than from
''' literals in this class.
''' </summary>
Public Class ProjectBillingTypes
    Inherits BaseTable

    Public Sub New()
        MyBase.New(New ProjectBillingType)
    End Sub

    ''' <summary>
    ''' Passing Nothing instead of an empty string for gudProjectBillingTypeId or strName raises
    ''' NullReferenceException at the Length checks. When strfield is Nothing all columns are
    ''' selected.
    ''' </summary>
    Public Function GetProjectBillingTypeDataTable(Optional ByVal gudProjectBillingTypeId As String = "", Optional ByVal strName As String = "", Optional ByVal strfield As String() = Nothing, Optional ByVal strJoin As String() = Nothing) As DataTable
        Dim strSQL As String
        Dim strWhere As String
        Dim MainTable As String

        strSQL = " SELECT "
        MainTable = objBaseRecordObject.GetTableName

        strWhere = ""

        If strfield Is Nothing Then
            strSQL = strSQL & " * FROM " & objBaseRecordObject.GetTableName
        Else
            Dim i = 0
            For Each item As String In strfield
                ' Only the last column is followed by FROM, so {"Name", "Code"} builds " SELECT
                ' Name, Code FROM " plus the table name.
                If i = strfield.Count - 1 Then
                    strSQL = strSQL & item & " FROM " & objBaseRecordObject.GetTableName
                Else
                    strSQL = strSQL & item & ", "
                End If
                i = i + 1
            Next
        End If

        If strJoin IsNot Nothing Then
            For Each item As String In strJoin
                ' Each join text is added after the FROM clause exactly as given, separated by one
                ' space, so the caller writes the full JOIN and ON syntax.
                strSQL = strSQL & " " & item
            Next
        End If


        ' Doubling single quotes keeps the value inside the SQL literal. The id is matched
        ' exactly, while the name is matched anywhere in the column, so "Fix" also finds "Fixed
        ' Price"; both filters are joined with " and ".
        If gudProjectBillingTypeId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & MainTable & ".ProjectBillingTypeId = '" & Replace(gudProjectBillingTypeId, "'", "''") & "'"
        End If

        If strName.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & MainTable & ".Name like '%" & Replace(strName, "'", "''") & "%'"
        End If

        ' " where" is added only when at least one filter was built, and the result is always
        ' sorted by Name.
        strSQL = strSQL & IIf(strWhere = "", "", " where") & strWhere
        strSQL = strSQL & " ORDER BY " & MainTable & ".Name "

        ' Only the first table of the returned DataSet is handed back.
        GetProjectBillingTypeDataTable = GetDataSet(strSQL).Tables(0)

    End Function

    ''' <summary>
    ''' Takes the same two filters as GetProjectBillingTypeDataTable but always selects every column
    ''' with no joins, and returns the rows as objects through Search.
    ''' </summary>
    Public Function GetProjectBillingTypes(Optional ByVal gudProjectBillingTypeId As String = "", Optional ByVal strName As String = "") As System.Collections.ArrayList
        Dim strSQL As String
        Dim strWhere As String
        Dim MainTable As String

        strSQL = " SELECT * FROM " & objBaseRecordObject.GetTableName
        MainTable = objBaseRecordObject.GetTableName

        strWhere = ""

        If gudProjectBillingTypeId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & MainTable & ".ProjectBillingTypeId = '" & Replace(gudProjectBillingTypeId, "'", "''") & "'"
        End If

        If strName.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & MainTable & ".Name like '%" & Replace(strName, "'", "''") & "%'"
        End If

        strSQL = strSQL & IIf(strWhere = "", "", " where") & strWhere
        strSQL = strSQL & " ORDER BY " & MainTable & ".Name "

        GetProjectBillingTypes = Search(strSQL)
    End Function

    Public Function DeleteProjectBillingType(ByVal gudProjectBillingTypeId As String) As Boolean
        Dim strSQL As String

        ' Deletes through the record's primary field name, so at most the rows with that key are
        ' removed; the Boolean comes straight from ExecuteSQL.
        strSQL = " Delete from " & objBaseRecordObject.GetTableName & " where " & objBaseRecordObject.GetPrimaryFieldName & " = '" & Replace(gudProjectBillingTypeId, "'", "''") & "'"

        DeleteProjectBillingType = ExecuteSQL(strSQL)
    End Function

End Class
