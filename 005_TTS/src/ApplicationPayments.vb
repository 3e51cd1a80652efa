''' <summary>
''' Data-access collection for application payment rows. The constructor hands the base class an
''' ApplicationPayment, whose table and primary field names the queries read back through
''' objBaseRecordObject. Both Get methods build a SELECT that adds each filter only when it is set
''' (a non-empty string or a positive number), joins filters with "and", doubles single quotes and
''' orders by Name; for example, intTwoCoId 5 with strName "Bo" gives "where T.TwoCoId = 5 and
''' T.Name like '%Bo%'". The DataTable variant can also pick columns and append join text, and the
''' ArrayList variant passes its SQL to Search. The single-record getters return the first match, or
''' a new blank ApplicationPayment when nothing matches.
''' </summary>
Public Class ApplicationPayments
    Inherits BaseTable
    Public Sub New()
        MyBase.New(New ApplicationPayment)
    End Sub
#Region "Gets"
    Public Function GetApplicationPaymentDataTable(Optional ByVal gudApplicationPaymentId As String = "", Optional ByVal intTwoCoId As Integer = 0, Optional ByVal intProductId As Integer = 0, _
                                    Optional ByVal strName As String = "", Optional ByVal gudMonthlyPackageId As String = "", _
                                    Optional ByVal gudPackageId As String = "", Optional ByVal dcAmount As Decimal = 0, _
                                    Optional ByVal strMonthlyPackage As String = "", Optional ByVal strPackage As String = "", Optional ByVal strfield() As String = Nothing, Optional ByVal strJoin() As String = Nothing) As DataTable
        Dim dtb As DataTable
        Dim strSQL As String = " SELECT "
        Dim strTableName As String = objBaseRecordObject.GetTableName()
        Dim strWhere As String = ""
        If strfield Is Nothing Then
            strSQL = strSQL & " * FROM " & objBaseRecordObject.GetTableName
        Else
            Dim inti As Integer = 0
            For Each strfieldname As String In strfield
                If inti = strfield.Count - 1 Then
                    strSQL = strSQL & strfieldname & " FROM " & objBaseRecordObject.GetTableName
                Else
                    strSQL = strSQL & strfieldname & ", "
                End If
                inti = inti + 1
            Next
        End If
        If strJoin Is Nothing = False Then
            For Each strJoinname As String In strJoin
                strSQL = strSQL & " " & strJoinname
            Next
        End If
        If gudApplicationPaymentId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".ApplicationPaymentId = '" & Replace(gudApplicationPaymentId, "'", "''") & "'"
        End If
        If intTwoCoId > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".TwoCoId = " & intTwoCoId & ""
        End If
        If intProductId > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".ProductId = " & intProductId & ""
        End If
        If strName.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".Name like '%" & Replace(strName, "'", "''") & "%'"
        End If
        If gudMonthlyPackageId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".MonthlyPackageId = '" & Replace(gudMonthlyPackageId, "'", "''") & "'"
        End If
        If gudPackageId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".PackageId = '" & Replace(gudPackageId, "'", "''") & "'"
        End If
        If dcAmount > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".Amount = " & Utilities.SqlNumber(dcAmount) & ""
        End If

        If strMonthlyPackage.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".MonthlyPackageId in (Select MonthlyPackageId from tblMonthlyPackage where Name like '%" & Replace(strMonthlyPackage, "'", "''") & "%')"
        End If

        If strPackage.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".PackageId in (Select PackageId from tblPackage where Name like '%" & Replace(strPackage, "'", "''") & "%')"
        End If

        strSQL = strSQL & IIf(strWhere = "", "", " where") & strWhere

        strSQL = strSQL & " ORDER BY " & strTableName & ".Name "

        dtb = GetDataSet(strSQL).Tables(0)
        Return dtb
    End Function
    Public Function GetApplicationPayments(Optional ByVal gudApplicationPaymentId As String = "", Optional ByVal intTwoCoId As Integer = 0, Optional ByVal intProductId As Integer = 0, _
                                    Optional ByVal strName As String = "", Optional ByVal gudMonthlyPackageId As String = "", _
                                    Optional ByVal gudPackageId As String = "", Optional ByVal dcAmount As Decimal = 0, _
                                    Optional ByVal strMonthlyPackage As String = "", Optional ByVal strPackage As String = "") As ArrayList

        Dim strWhere As String = ""
        Dim strSQL As String = " SELECT * FROM " & objBaseRecordObject.GetTableName
        Dim strTableName As String = objBaseRecordObject.GetTableName()


        If gudApplicationPaymentId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".ApplicationPaymentId = '" & Replace(gudApplicationPaymentId, "'", "''") & "'"
        End If
        If intTwoCoId > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".TwoCoId = " & intTwoCoId & ""
        End If
        If intProductId > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".ProductId = " & intProductId & ""
        End If
        If strName.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".Name like '%" & Replace(strName, "'", "''") & "%'"
        End If
        If gudMonthlyPackageId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".MonthlyPackageId = '" & Replace(gudMonthlyPackageId, "'", "''") & "'"
        End If
        If gudPackageId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".PackageId = '" & Replace(gudPackageId, "'", "''") & "'"
        End If
        If dcAmount > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".Amount = " & Utilities.SqlNumber(dcAmount) & ""
        End If

        If strMonthlyPackage.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".MonthlyPackageId in (Select MonthlyPackageId from tblMonthlyPackage where Name like '%" & Replace(strMonthlyPackage, "'", "''") & "%')"
        End If

        If strPackage.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".PackageId in (Select PackageId from tblPackage where Name like '%" & Replace(strPackage, "'", "''") & "%')"
        End If

        strSQL = strSQL & IIf(strWhere = "", "", " where") & strWhere

        strSQL = strSQL & " ORDER BY " & strTableName & ".Name "

        Return Search(strSQL)

    End Function
#End Region
#Region "Deletes"
    Function DeleteApplicationPayment(ByVal intApplicationPaymentId As String) As Boolean
        Dim strSQL As String

        strSQL = " Delete from " & objBaseRecordObject.GetTableName & " where " & objBaseRecordObject.GetPrimaryFieldName & " = '" & Replace(intApplicationPaymentId, "'", "''") & "'"
        Return ExecuteSQL(strSQL)

    End Function
#End Region
    Public Function GetApplicationPayment(ByVal strPackageId As String) As ApplicationPayment
        Dim objApplicationPayment As ApplicationPayment = New ApplicationPayment
        Dim aryApplicationPayments As ArrayList

        aryApplicationPayments = Me.GetApplicationPayments(, , , , , strPackageId)
        If aryApplicationPayments.Count > 0 Then
            objApplicationPayment = aryApplicationPayments(0)
        End If

        Return objApplicationPayment
    End Function
    Public Function GetApplicationPayment(ByVal strMonthlyPackageId As String, ByVal strPackageId As String) As ApplicationPayment
        Dim objApplicationPayment As ApplicationPayment = New ApplicationPayment
        Dim aryApplicationPayments As ArrayList

        aryApplicationPayments = Me.GetApplicationPayments(, , , , strMonthlyPackageId, strPackageId)
        If aryApplicationPayments.Count > 0 Then
            objApplicationPayment = aryApplicationPayments(0)
        End If

        Return objApplicationPayment
    End Function
    Public Function GetApplicationPaymentByProductId(ByVal strProudctID As String, ByVal str2CheckOId As String) As ApplicationPayment
        Dim objApplicationPayment As ApplicationPayment = New ApplicationPayment
        Dim aryApplicationPayments As ArrayList

        aryApplicationPayments = Me.GetApplicationPayments(, str2CheckOId, strProudctID)
        If aryApplicationPayments.Count > 0 Then
            objApplicationPayment = aryApplicationPayments(0)
        End If

        Return objApplicationPayment
    End Function
End Class
