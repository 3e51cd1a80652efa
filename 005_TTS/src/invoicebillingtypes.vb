''' <summary>
''' InvoiceBillingTypes runs queries against the table of the InvoiceBillingType record handed to
''' the base constructor, and reads the table and key names from objBaseRecordObject.
''' GetInvoiceBillingTypeDataTable and GetInvoiceBillingTypes apply the same two optional filters:
''' an exact InvoiceBillingTypeId match and a Name substring match, joined with "and" and ordered by
''' Name. The first can also choose columns and add join fragments, and returns a DataTable through
''' BaseTable.GetDataSet. The second returns the ArrayList from Search. DeleteInvoiceBillingType
''' removes one row by its primary field and returns ExecuteSQL's result.
''' </summary>
Public Class InvoiceBillingTypes
    Inherits BaseTable

    Sub New()
        MyBase.New(New InvoiceBillingType)

    End Sub

    ''' <summary>
    ''' An empty string for either filter leaves it out. When strfield is given it must hold at
    ''' least one column, because the FROM clause is only written while the last column is handled;
    ''' for example, {"Name", "InvoiceBillingTypeId"} gives " SELECT Name, InvoiceBillingTypeId FROM
    ''' " followed by the table name.
    ''' </summary>
    Function GetInvoiceBillingTypeDataTable(Optional ByVal gudInvoiceBillingTypeId As String = "", _
                                        Optional ByVal strName As String = "", _
                                        Optional ByVal strfield() As String = Nothing, Optional ByVal strJoin() As String = Nothing) As System.Data.DataTable

        Dim strSQL As String
        Dim tblName As String
        Dim strWhereClause As String
        strSQL = " SELECT "

        tblName = objBaseRecordObject.GetTableName()
        strWhereClause = ""

        If strfield Is Nothing Then
            strSQL = strSQL & " * FROM " & objBaseRecordObject.GetTableName()
        Else
            Dim strTemp As String
            Dim i As Integer = 0

            For Each strTemp In strfield
                ' The last column is followed by FROM and the table name, and each earlier column
                ' by a comma.
                If i = strfield.Count - 1 Then
                    strSQL = strSQL & strTemp & " FROM " & objBaseRecordObject.GetTableName()
                Else
                    strSQL = strSQL & strTemp & ", "
                End If
                i = i + 1
            Next

        End If

        Dim strTemp2 As String
        If Not strJoin Is Nothing Then
            ' Join fragments go in verbatim, each after a space, between the FROM clause and the
            ' WHERE clause, so they may add tables to the query.
            For Each strTemp2 In strJoin
                strSQL &= " " & strTemp2
            Next
        End If

        If gudInvoiceBillingTypeId.Length > 0 Then
            ' " and " goes in only after a condition already exists, so a single filter never
            ' starts with it.
            strWhereClause += IIf(strWhereClause = "", "", " and ")
            ' Single quotes are doubled so the value stays inside the SQL literal, so O'Neil
            ' becomes O''Neil.
            strWhereClause += " " & tblName & ".InvoiceBillingTypeId = '" & Replace(gudInvoiceBillingTypeId, "'", "''") & "'"
        End If

        If strName.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ")
            ' The value is wrapped in % wildcards, so it matches any Name that contains it.
            strWhereClause += " " & tblName & ".Name like '%" & Replace(strName, "'", "''") & "%'"
        End If
        ' " where" is added only when at least one filter was set, and the clause itself starts
        ' with a space.
        strSQL = strSQL + IIf(strWhereClause = "", "", " where") + strWhereClause

        strSQL &= " ORDER BY " & tblName & ".Name "

        ' Only the first table of the returned DataSet is used.
        GetInvoiceBillingTypeDataTable = BaseTable.GetDataSet(strSQL).Tables(0)

    End Function

    Function GetInvoiceBillingTypes(Optional ByVal gudInvoiceBillingTypeId As String = "", _
                                Optional ByVal strName As String = "") As ArrayList

        Dim strSQL As String
        Dim tblName As String
        Dim strWhereClause As String
        strSQL = " SELECT * FROM " & objBaseRecordObject.GetTableName()
        tblName = objBaseRecordObject.GetTableName()
        strWhereClause = ""

        If gudInvoiceBillingTypeId.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ")
            strWhereClause += " " & tblName & ".InvoiceBillingTypeId = '" & Replace(gudInvoiceBillingTypeId, "'", "''") & "'"
        End If

        If strName.Length > 0 Then
            strWhereClause += IIf(strWhereClause = "", "", " and ")
            strWhereClause += " " & tblName & ".Name like '%" & Replace(strName, "'", "''") & "%'"
        End If
        strSQL = strSQL + IIf(strWhereClause = "", "", " where") + strWhereClause

        strSQL &= " ORDER BY " & tblName & ".Name "

        ' The query built above goes to Search, and its ArrayList is returned unchanged.
        GetInvoiceBillingTypes = Me.Search(strSQL)

    End Function

    Function DeleteInvoiceBillingType(ByVal strId As String) As Boolean
        Dim strSQL As String

        ' The key column comes from GetPrimaryFieldName rather than a fixed name, and the id's
        ' quotes are doubled in the same way as in the filters.
        strSQL = " Delete from " & objBaseRecordObject.GetTableName() & " where " & objBaseRecordObject.GetPrimaryFieldName() & " = '" & Replace(strId, "'", "''") & "'"
        DeleteInvoiceBillingType = ExecuteSQL(strSQL)
    End Function


End Class
