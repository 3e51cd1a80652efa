''' <summary>
''' Summary of tblRecipientType.
''' </summary>
Public Class RecipientTypes
    Inherits BaseTable

    #Region "Properties"

    ''' <summary>
    ''' Hands the base a new RecipientType; the queries below take their table and key names from
    ''' objBaseRecordObject.
    ''' </summary>
    Public Sub New()
        MyBase.New(New RecipientType())
    End Sub

    ''' <summary>
    ''' Builds one SELECT from optional parts and returns the first table of the DataSet. strfield
    ''' lists the columns, or * when it is Nothing. strJoin adds raw join clauses after FROM. The id
    ''' and Name filters are joined with AND. Rows are ordered by Name. Pass empty strings rather
    ''' than Nothing to skip a filter, because .Length is read on each one.
    ''' </summary>
    Public Function GetRecipientTypeDataTable(Optional ByVal gudRecipientTypeId As String = "", Optional ByVal strName As String = "", Optional ByVal strfield() As String = Nothing, Optional ByVal strJoin() As String = Nothing) As DataTable
        Dim strSQL As String
        strSQL = " SELECT "
        Dim strTableName As String = objBaseRecordObject.GetTableName()
        Dim strWhereClause As String = ""
        Dim intIndex As Integer
        Dim strSingleField As String
        Dim strSingleJoin As String
        If strfield Is Nothing Then
            strSQL = strSQL + " * FROM " + objBaseRecordObject.GetTableName()
        Else
            intIndex = 0
            For Each strSingleField In strfield
                ' Only the last column is followed by FROM instead of a comma. For example,
                ' {"Name","RecipientTypeId"} yields " SELECT Name, RecipientTypeId FROM " plus the
                ' table name.
                If intIndex = strfield.Count - 1 Then
                    strSQL = strSQL + strSingleField + " FROM " + objBaseRecordObject.GetTableName()
                Else
                    strSQL = strSQL + strSingleField + ", "
                End If
                intIndex += 1
            Next
        End If

        If strJoin IsNot Nothing Then
            For Each strSingleJoin In strJoin
                strSQL = strSQL + " " + strSingleJoin
            Next
        End If


        If gudRecipientTypeId.Length > 0 Then
            ' IIf adds " and " only when a condition is already present, so the first condition
            ' gets no connector.
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause + " " + strTableName + ".RecipientTypeId = '" + Replace(gudRecipientTypeId, "'", "''") + "'"
        End If

        If strName.Length > 0 Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ")
            ' Name is matched as a substring with % on both sides. Single quotes are doubled so
            ' the text stays one literal, so it's becomes 'it''s'.
            strWhereClause = strWhereClause + " " + strTableName + ".Name like '%" + Replace(strName, "'", "''") + "%'"
        End If

        ' Each condition starts with a space, so " where" can be joined directly. With no filters,
        ' no WHERE is added at all.
        strSQL = strSQL + IIf(strWhereClause = "", "", " where") + strWhereClause

        strSQL = strSQL + " ORDER BY " + strTableName + ".Name "

        GetRecipientTypeDataTable = GetDataSet(strSQL).Tables(0)
    End Function

    ''' <summary>
    ''' Uses the same filters and Name ordering as GetRecipientTypeDataTable, but always selects *
    ''' with no joins and returns the ArrayList from Search.
    ''' </summary>
    Public Function GetRecipientTypes(Optional ByVal gudRecipientTypeId As String = "", Optional ByVal strName As String = "") As ArrayList
        Dim strSQL As String
        strSQL = " SELECT * FROM " + objBaseRecordObject.GetTableName()
        Dim strTableName As String = objBaseRecordObject.GetTableName()
        Dim strWhereClause As String = ""

        If gudRecipientTypeId.Length > 0 Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause + " " + strTableName + ".RecipientTypeId = '" + Replace(gudRecipientTypeId, "'", "''") + "'"
        End If

        If strName.Length > 0 Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause + " " + strTableName + ".Name like '%" + Replace(strName, "'", "''") + "%'"
        End If

        strSQL = strSQL + IIf(strWhereClause = "", "", " where") + strWhereClause

        strSQL = strSQL + " ORDER BY " + strTableName + ".Name "

        GetRecipientTypes = Search(strSQL)
    End Function

    Public Function DeleteRecipientType(ByVal intRecipientTypeId As String) As Boolean
        Dim strSQL As String

        ' Matches the key column named by GetPrimaryFieldName against the quote-doubled id as a
        ' string literal, and returns the Boolean from ExecuteSQL.
        strSQL = " Delete from " + objBaseRecordObject.GetTableName() + " where " + objBaseRecordObject.GetPrimaryFieldName() + " = '" + Replace(intRecipientTypeId, "'", "''") + "'"

        DeleteRecipientType = ExecuteSQL(strSQL)
    End Function
    #End Region


End Class
