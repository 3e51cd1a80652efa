Imports Encryption.Encryption
''' <summary>
''' Builds SQL queries against the table of its AccountInitial prototype. Each optional parameter
''' left at its default is skipped, and each other parameter adds one condition joined with "and".
''' </summary>
Public Class AccountInitials
    Inherits BaseTable

    Sub New()
        ' The AccountInitial passed here becomes objBaseRecordObject, the source of the table name
        ' used in every query below.
        MyBase.New(New AccountInitial)
    End Sub

    ''' <summary>
    ''' Doubles each single quote so a value can sit inside a '...' SQL literal; for example, O'Neil
    ''' becomes O''Neil. It does not escape % or _, so those still act as wildcards inside the LIKE
    ''' filters. A Nothing argument fails on Replace.
    ''' </summary>
    Private Shared Function EscapeSql(ByVal strValue As String) As String
        Return strValue.Replace("'", "''")
    End Function


    ''' <summary>
    ''' Returns the first table of the result. Strings filter only when non-empty, integers only
    ''' when greater than 0, and dates only when they differ from 1/1/1900. String parameters must
    ''' not be Nothing because .Length is read on each one. strfield and strJoin change the column
    ''' list and add join text.
    ''' </summary>
    Function GetAccountInitialDataTable(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudAccountInitialId As String = "", Optional ByVal gudPaymentCode As String = "", Optional ByVal dtStartDate As Date = #1/1/1900#, Optional ByVal dtExpiryDate As Date = #1/1/1900#, Optional ByVal intAccountId As Integer = 0, Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As Date = #1/1/1900#, Optional ByVal intNumberOfUser As Integer = 0, Optional ByVal gudEmployeeId As String = "", Optional ByVal dtCreationDate As Date = #1/1/1900#, Optional ByVal strPaymentCo As String = "", Optional ByVal strStatus As String = "", Optional ByVal strEmployee As String = "", Optional ByVal strfield() As String = Nothing, Optional ByVal strJoin() As String = Nothing) As DataTable
        Dim strSelect As String = " SELECT "
        Dim strTableName As String = objBaseRecordObject.GetTableName
        Dim strCriteria As String = ""
        ' With no field list the query selects every column. Otherwise the elements are joined
        ' with ", " and FROM follows the last one.
        If strfield Is Nothing Then
            strSelect += " * FROM " + objBaseRecordObject.GetTableName()
        Else
            Dim x As Integer = 0
            For Each element As String In strfield
                ' For example, strfield {"AccountId", "StartDate"} gives " SELECT AccountId,
                ' StartDate FROM " followed by the table name.
                If x = strfield.Count - 1 Then
                    strSelect += element + " FROM " + objBaseRecordObject.GetTableName()
                Else
                    strSelect += element + ", "
                End If
                x = x + 1
            Next
        End If
        ' Join clauses are appended word for word after FROM and before WHERE, each preceded by a
        ' space.
        If strJoin IsNot Nothing Then
            For Each element As String In strJoin
                strSelect += " " + element
            Next
        End If

        If gudAccountInitialId.Length > 0 Then
            ' The IIf adds " and " only once a condition already exists. Thus PaymentCode "X" plus
            ' AccountId 5 gives "PaymentCode = 'X' and AccountId = 5", each prefixed by the table
            ' name.
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria += " " + strTableName + ".AccountInitialId = '" & EscapeSql(gudAccountInitialId) & "'"
        End If

        If gudPaymentCode.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria += " " + strTableName + ".PaymentCode = '" & EscapeSql(gudPaymentCode) & "'"
        End If

        ' Dates match by exact equality on the text Utilities.SqlDate produces, not by range.
        If dtStartDate <> #1/1/1900# Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria += " " + strTableName + ".StartDate = '" & Utilities.SqlDate(dtStartDate) & "'"
        End If

        If dtExpiryDate <> #1/1/1900# Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria += " " + strTableName + ".ExpiryDate = '" & Utilities.SqlDate(dtExpiryDate) & "'"
        End If

        ' Integer filters go in without quotes; a value of 0 or less adds no condition.
        If intAccountId > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria += " " + strTableName + ".AccountId = " & intAccountId & ""
        End If

        If gudStatusId.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria += " " + strTableName + ".StatusId = '" & EscapeSql(gudStatusId) & "'"
        End If

        If dtStatusChangeDate <> #1/1/1900# Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria += " " + strTableName + ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If

        If intNumberOfUser > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria += " " + strTableName + ".NumberOfUser = " & intNumberOfUser & ""
        End If

        If gudEmployeeId.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria += " " + strTableName + ".EmployeeId = '" & EscapeSql(gudEmployeeId) & "'"
        End If

        If dtCreationDate <> #1/1/1900# Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria += " " + strTableName + ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If

        If strPaymentCo.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            ' Name filters match the text anywhere inside the related table's Name column, through
            ' a LIKE '%...%' subquery on the key.
            strCriteria += " " + strTableName + ".PaymentCode in (Select PaymentCoId from tblPaymentCo where Name like '%" + EscapeSql(strPaymentCo) + "%')"
        End If

        If strStatus.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria += " " + strTableName + ".StatusId in (Select StatusId from tblStatus where Name like '%" + EscapeSql(strStatus) + "%')"
        End If

        If strEmployee.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            ' Matches against FirstName, a space, then LastName, so "Ann Lee" can match a full
            ' name as well as either part.
            strCriteria += " " + strTableName + ".EmployeeId in (Select EmployeeId from tblEmployee where FirstName + ' ' + LastName like '%" + EscapeSql(strEmployee) + "%')"
        End If

        ' When bWithOutDelete is True, which is the default, rows whose StatusId equals this fixed
        ' GUID are left out. The condition is added last, so it is always combined with the others
        ' by "and".
        If bWithOutDelete = True Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria += " " + strTableName + ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If

        ' " where" is added only when some condition exists. The criteria string already starts
        ' with a space, so the keyword and the first condition stay separated.
        strSelect += IIf(strCriteria = "", "", " where") & strCriteria
        Dim G_Dataset As DataSet = GetDataSet(strSelect)
        ' Only the first table of the returned DataSet is used.
        GetAccountInitialDataTable = G_Dataset.Tables(0)
    End Function


    ''' <summary>
    ''' Uses the same filters and defaults as GetAccountInitialDataTable, without the column list or
    ''' joins, and returns the result of the inherited Search instead of a DataTable. A change to
    ''' one filter's SQL belongs in both methods so the two stay in step.
    ''' </summary>
    Function GetAccountInitials(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudAccountInitialId As String = "", Optional ByVal gudPaymentCode As String = "", Optional ByVal dtStartDate As Date = #1/1/1900#, Optional ByVal dtExpiryDate As Date = #1/1/1900#, Optional ByVal intAccountId As Integer = 0, Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As Date = #1/1/1900#, Optional ByVal intNumberOfUser As Integer = 0, Optional ByVal gudEmployeeId As String = "", Optional ByVal dtCreationDate As Date = #1/1/1900#, Optional ByVal strPaymentCo As String = "", Optional ByVal strStatus As String = "", Optional ByVal strEmployee As String = "") As ArrayList
        Dim strSelect As String = " SELECT * FROM " + objBaseRecordObject.GetTableName()
        Dim strTableName As String = objBaseRecordObject.GetTableName
        Dim strCriteria As String = ""
        If gudAccountInitialId.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria += " " + strTableName + ".AccountInitialId = '" & EscapeSql(gudAccountInitialId) & "'"
        End If

        If gudPaymentCode.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria += " " + strTableName + ".PaymentCode = '" & EscapeSql(gudPaymentCode) & "'"
        End If

        If dtStartDate <> #1/1/1900# Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria += " " + strTableName + ".StartDate = '" & Utilities.SqlDate(dtStartDate) & "'"
        End If

        If dtExpiryDate <> #1/1/1900# Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria += " " + strTableName + ".ExpiryDate = '" & Utilities.SqlDate(dtExpiryDate) & "'"
        End If

        If intAccountId > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria += " " + strTableName + ".AccountId = " & intAccountId & ""
        End If

        If gudStatusId.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria += " " + strTableName + ".StatusId = '" & EscapeSql(gudStatusId) & "'"
        End If

        If dtStatusChangeDate <> #1/1/1900# Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria += " " + strTableName + ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If

        If intNumberOfUser > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria += " " + strTableName + ".NumberOfUser = " & intNumberOfUser & ""
        End If

        If gudEmployeeId.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria += " " + strTableName + ".EmployeeId = '" & EscapeSql(gudEmployeeId) & "'"
        End If

        If dtCreationDate <> #1/1/1900# Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria += " " + strTableName + ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If

        If strPaymentCo.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria += " " + strTableName + ".PaymentCode in (Select PaymentCoId from tblPaymentCo where Name like '%" + EscapeSql(strPaymentCo) + "%')"
        End If

        If strStatus.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria += " " + strTableName + ".StatusId in (Select StatusId from tblStatus where Name like '%" + EscapeSql(strStatus) + "%')"
        End If

        If strEmployee.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria += " " + strTableName + ".EmployeeId in (Select EmployeeId from tblEmployee where FirstName + ' ' + LastName like '%" + EscapeSql(strEmployee) + "%')"
        End If

        If bWithOutDelete = True Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            ' Like the DataTable version, this leaves out the fixed StatusId unless bWithOutDelete
            ' is False.
            strCriteria += " " + strTableName + ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If

        strSelect += IIf(strCriteria = "", "", " where") & strCriteria
        ' The finished SELECT * query, with its optional where clause, is passed to Search, whose
        ' ArrayList becomes the return value.
        GetAccountInitials = Search(strSelect)
    End Function

End Class
