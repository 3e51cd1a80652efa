' Builds SELECT queries over the license table from optional filter arguments and runs them
' through inherited BaseTable helpers, returning either a DataTable or the list produced by
' Search. GetLicenseDataTable matches most text filters with LIKE '%...%' and accepts custom
' column lists and join fragments, while GetLicenses matches the same text filters exactly. Both
' treat empty strings, zero integers and 1/1/1900 dates as "no filter". GetLicenseByAccountId
' takes the newest license for an account from GetLicenses, and AllowNumberOfUser compares the
' user count read from that license's FinalKey with a filtered employee count. GetExpiryDate keeps
' a stored date on the license in step with the current day, consulting a network time server when
' the computer's date differs, and saves the result.
Imports Encryption
Imports System.IO
Imports System.Net.Sockets

Public Class Licenses
    Inherits BaseTable
    ''' <summary>
    ''' Hands a fresh License to BaseTable; the inherited members used below (objBaseRecordObject,
    ''' GetDataSet, Search, GetById, Save) come from the base class.
    ''' </summary>
    Sub New()
        MyBase.New(New License)
    End Sub
    ''' <summary>
    ''' Returns the first table of the query result, so callers get raw rows rather than License
    ''' objects; strfield and strJoin let the caller narrow the columns and add joins.
    ''' </summary>
    Public Function GetLicenseDataTable(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudLicenseId As String = "", Optional ByVal strInitialKey As String = "", Optional ByVal strFinalKey As String = "", Optional ByVal intLicense_ProductId As Integer = Nothing, Optional ByVal strLicense_ProductName As String = "", Optional ByVal strLicense_ProductKey As String = "", Optional ByVal intLicense_VersionMajor As Integer = Nothing, Optional ByVal intLicense_VersionMinner As Integer = Nothing, Optional ByVal strLicense_ClientMacAddress As String = "", Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As DateTime = #1/1/1900#, Optional ByVal dtCreationDate As DateTime = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As DateTime = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "", Optional ByVal strfield As String() = Nothing, Optional ByVal strJoin As String() = Nothing) As DataTable

        Dim dtDataTabla As DataTable
        Dim strSql As String
        strSql = " SELECT "

        Dim strTableName As String = objBaseRecordObject.GetTableName
        Dim strRestriction As String = ""
        Dim intIndex As Integer
        Dim strSeleccion, strJoinSelect As String

        ' The column list is joined with ", " and FROM is appended after the last entry, e.g.
        ' {"LicenseId","FinalKey"} gives "SELECT LicenseId, FinalKey FROM <table>"; with an empty
        ' array the loop adds nothing, not even the FROM clause.
        If strfield Is Nothing Then

            strSql += " * FROM " & objBaseRecordObject.GetTableName

        Else
            intIndex = 0
            For Each strSeleccion In strfield
                If intIndex = strfield.Count - 1 Then
                    strSql += strSeleccion & " FROM " & objBaseRecordObject.GetTableName
                Else
                    strSql += strSeleccion & ", "
                End If
                intIndex += 1
            Next
        End If

        ' Join fragments go between FROM and WHERE separated by single spaces, so each must be a
        ' complete join clause; filter columns below are qualified with the table name so a
        ' same-named column in a joined table does not clash.
        If strJoin IsNot Nothing Then
            For Each strJoinSelect In strJoin
                strSql += " " & strJoinSelect
            Next
        End If

        ' Each filter adds " and " only when a condition already exists, and single quotes are
        ' doubled, e.g. LicenseId "a'b" plus bWithOutDelete gives " <table>.LicenseId = 'a''b' and
        ' <table>.StatusId  <> '...'".
        If gudLicenseId.Length > 0 Then
            strRestriction += IIf(strRestriction = "", "", " and ")
            strRestriction += " " & strTableName & (".LicenseId = '" & (gudLicenseId.Replace("'", "''") & "'"))
        End If

        ' Key, product and MAC filters here are substring matches wrapped in '%...%', unlike the
        ' exact matches in GetLicenses.
        If strInitialKey.Length > 0 Then
            strRestriction += IIf(strRestriction = "", "", " and ")
            strRestriction += " " & strTableName & (".InitialKey like '%" & (strInitialKey.Replace("'", "''") & "%'"))
        End If

        If strFinalKey.Length > 0 Then
            strRestriction += IIf(strRestriction = "", "", " and ")
            strRestriction += " " & strTableName & (".FinalKey like '%" & (strFinalKey.Replace("'", "''") & "%'"))
        End If

        ' Integer parameters default to Nothing, which is 0 for Integer, so only positive values
        ' filter; a real id or version of 0 cannot be searched for.
        If intLicense_ProductId > 0 Then
            strRestriction += IIf(strRestriction = "", "", " and ")
            strRestriction += " " & strTableName & (".License_ProductId = " & intLicense_ProductId & "")
        End If

        If strLicense_ProductName.Length > 0 Then
            strRestriction += IIf(strRestriction = "", "", " and ")
            strRestriction += " " & strTableName & (".License_ProductName like '%" & (strLicense_ProductName.Replace("'", "''") & "%'"))
        End If

        If strLicense_ProductKey.Length > 0 Then
            strRestriction += IIf(strRestriction = "", "", " and ")
            strRestriction += " " & strTableName & (".License_ProductKey like '%" & (strLicense_ProductKey.Replace("'", "''") & "%'"))
        End If

        If intLicense_VersionMajor > 0 Then
            strRestriction += IIf(strRestriction = "", "", " and ")
            strRestriction += " " & strTableName & (".License_VersionMajor = " & intLicense_VersionMajor & "")
        End If

        If intLicense_VersionMinner > 0 Then
            strRestriction += IIf(strRestriction = "", "", " and ")
            strRestriction += " " & strTableName & (".License_VersionMinner = " & intLicense_VersionMinner & "")
        End If

        If strLicense_ClientMacAddress.Length > 0 Then
            strRestriction += IIf(strRestriction = "", "", " and ")
            strRestriction += " " & strTableName & (".License_ClientMacAddress like '%" & (strLicense_ClientMacAddress.Replace("'", "''") & "%'"))
        End If

        If gudStatusId.Length > 0 Then
            strRestriction += IIf(strRestriction = "", "", " and ")
            strRestriction += " " & strTableName & (".StatusId = '" & (gudStatusId.Replace("'", "''") & "'"))
        End If

        ' 1/1/1900 marks an unset date; other dates are concatenated as text in the current
        ' culture's format and compared for equality, so the time part must match too.
        If dtStatusChangeDate <> #1/1/1900# Then
            strRestriction += IIf(strRestriction = "", "", " and ")
            strRestriction += " " & strTableName & (".StatusChangeDate = '" & (dtStatusChangeDate & "'"))
        End If

        If dtCreationDate <> #1/1/1900# Then
            strRestriction += IIf(strRestriction = "", "", " and ")
            strRestriction += " " & strTableName & (".CreationDate = '" & (dtCreationDate & "'"))
        End If

        If gudCreatedById.Length > 0 Then
            strRestriction += IIf(strRestriction = "", "", " and ")
            strRestriction += " " & strTableName & (".CreatedById = '" & (gudCreatedById.Replace("'", "''") & "'"))
        End If

        If dtModificationDate <> #1/1/1900# Then
            strRestriction += IIf(strRestriction = "", "", " and ")
            strRestriction += " " & strTableName & (".ModificationDate = '" & (dtModificationDate & "'"))
        End If

        If gudModifyById.Length > 0 Then
            strRestriction += IIf(strRestriction = "", "", " and ")
            strRestriction += " " & strTableName & (".ModifyById = '" & (gudModifyById.Replace("'", "''") & "'"))
        End If

        If gudAccountId.Length > 0 Then
            strRestriction += IIf(strRestriction = "", "", " and ")
            strRestriction += " " & strTableName & (".AccountId = '" & (gudAccountId.Replace("'", "''") & "'"))
        End If

        ' Status and account names are resolved through subqueries on tblStatus and tblAccount
        ' with a LIKE match, so one name fragment can select several ids.
        If strStatus.Length > 0 Then
            strRestriction += IIf(strRestriction = "", "", " and ")
            strRestriction += " " & strTableName & (".StatusId in (Select StatusId from tblStatus where Name like '%" & (strStatus.Replace("'", "''") & "%')"))
        End If

        If strAccount.Length > 0 Then
            strRestriction += IIf(strRestriction = "", "", " and ")
            strRestriction += " " & strTableName & (".AccountId in (Select AccountId from tblAccount where Name like '%" & (strAccount.Replace("'", "''") & "%')"))
        End If

        ' With bWithOutDelete True (the default), rows whose StatusId equals this fixed GUID are
        ' excluded; pass False to include them.
        If bWithOutDelete Then
            strRestriction += IIf(strRestriction = "", "", " and ")
            strRestriction += " " & strTableName & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If

        ' " where" is added only when at least one condition exists; the conditions already start
        ' with a space.
        strSql += IIf(strRestriction = "", "", " where") & strRestriction

        ' Newest licenses come first, which GetLicenseByAccountId relies on when it takes the
        ' first entry.
        strSql += " ORDER BY " & strTableName & ".CreationDate  DESC"

        dtDataTabla = GetDataSet(strSql).Tables(0)
        Return dtDataTabla
    End Function


    ''' <summary>
    ''' Returns the most recently created license for the account, or a new empty License when none
    ''' matches.
    ''' </summary>
    Public Function GetLicenseByAccountId(ByVal gudAccountId As System.Guid) As License

        Dim objLicenses As System.Collections.ArrayList
        Dim objLicense As New License
        objLicenses = New System.Collections.ArrayList
        ' The account id is the 17th positional argument, landing in GetLicenses' gudAccountId
        ' parameter; True keeps the StatusId exclusion on.
        objLicenses = GetLicenses(True, , , , , , , , , , , , , , , , gudAccountId.ToString)
        If objLicenses.Count > 0 Then
            objLicense = objLicenses(0)
        End If
        Return objLicense
    End Function

    ''' <summary>
    ''' Returns True when the user count read from the account's license key is at least the number
    ''' of employees returned for the account.
    ''' </summary>
    Public Function AllowNumberOfUser(ByVal gudAccountId As Guid) As Boolean
        Dim EncrypterClass As New Encrypter()
        Dim alEmployee As New System.Collections.ArrayList
        Dim EmployeeClass As New Employees
        AllowNumberOfUser = False
        ' The fixed GUID and the account id are passed positionally to GetEmployees as filters;
        ' the comparison below uses only the count of the returned list.
        alEmployee = EmployeeClass.GetEmployees(True, , , , , , , , , , "ac0122d5-3eb2-4d37-adc4-ec6210805968", , , , , , , , gudAccountId.ToString)
        ' GetNumberOfUsers reads the count from FinalKey; e.g. a count of 5 allows 5 employees
        ' (True) but not 6 (False).
        If EncrypterClass.GetNumberOfUsers(GetLicenseByAccountId(gudAccountId).FinalKey, False) >= alEmployee.Count Then AllowNumberOfUser = True
    End Function

    ''' <summary>
    ''' Same filters as GetLicenseDataTable but without column or join options, and key, product
    ''' name, product key and MAC filters compare with "=", not LIKE.
    ''' </summary>
    Public Function GetLicenses(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudLicenseId As String = "", Optional ByVal strInitialKey As String = "", Optional ByVal strFinalKey As String = "", Optional ByVal intLicense_ProductId As Integer = Nothing, Optional ByVal strLicense_ProductName As String = "", Optional ByVal strLicense_ProductKey As String = "", Optional ByVal intLicense_VersionMajor As Integer = Nothing, Optional ByVal intLicense_VersionMinner As Integer = Nothing, Optional ByVal strLicense_ClientMacAddress As String = "", Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As DateTime = #1/1/1900#, Optional ByVal dtCreationDate As DateTime = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As DateTime = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "") As ArrayList
        Dim strSql As String
        strSql = " SELECT * FROM " & objBaseRecordObject.GetTableName
        Dim strTableName As String = objBaseRecordObject.GetTableName
        Dim strRestriction As String = ""


        If gudLicenseId.Length > 0 Then
            strRestriction += IIf(strRestriction = "", "", " and ")
            strRestriction += " " & strTableName & (".LicenseId = '" & (gudLicenseId.Replace("'", "''") & "'"))
        End If

        If strInitialKey.Length > 0 Then
            strRestriction += IIf(strRestriction = "", "", " and ")
            strRestriction += " " & strTableName & (".InitialKey  = '" & (strInitialKey.Replace("'", "''") & "'"))
        End If

        If strFinalKey.Length > 0 Then
            strRestriction += IIf(strRestriction = "", "", " and ")
            strRestriction += " " & strTableName & (".FinalKey = '" & (strFinalKey.Replace("'", "''") & "'"))
        End If

        If intLicense_ProductId > 0 Then
            strRestriction += IIf(strRestriction = "", "", " and ")
            strRestriction += " " & strTableName & (".License_ProductId = " & intLicense_ProductId & "")
        End If

        If strLicense_ProductName.Length > 0 Then
            strRestriction += IIf(strRestriction = "", "", " and ")
            strRestriction += " " & strTableName & (".License_ProductName = '" & (strLicense_ProductName.Replace("'", "''") & "'"))
        End If

        If strLicense_ProductKey.Length > 0 Then
            strRestriction += IIf(strRestriction = "", "", " and ")
            strRestriction += " " & strTableName & (".License_ProductKey = '" & (strLicense_ProductKey.Replace("'", "''") & "'"))
        End If

        If intLicense_VersionMajor > 0 Then
            strRestriction += IIf(strRestriction = "", "", " and ")
            strRestriction += " " & strTableName & (".License_VersionMajor = " & intLicense_VersionMajor & "")
        End If

        If intLicense_VersionMinner > 0 Then
            strRestriction += IIf(strRestriction = "", "", " and ")
            strRestriction += " " & strTableName & (".License_VersionMinner = " & intLicense_VersionMinner & "")
        End If

        If strLicense_ClientMacAddress.Length > 0 Then
            strRestriction += IIf(strRestriction = "", "", " and ")
            strRestriction += " " & strTableName & (".License_ClientMacAddress = '" & (strLicense_ClientMacAddress.Replace("'", "''") & "'"))
        End If

        If gudStatusId.Length > 0 Then
            strRestriction += IIf(strRestriction = "", "", " and ")
            strRestriction += " " & strTableName & (".StatusId = '" & (gudStatusId.Replace("'", "''") & "'"))
        End If

        If dtStatusChangeDate <> #1/1/1900# Then
            strRestriction += IIf(strRestriction = "", "", " and ")
            strRestriction += " " & strTableName & (".StatusChangeDate = '" & (dtStatusChangeDate & "'"))
        End If

        If dtCreationDate <> #1/1/1900# Then
            strRestriction += IIf(strRestriction = "", "", " and ")
            strRestriction += " " & strTableName & (".CreationDate = '" & (dtCreationDate & "'"))
        End If

        If gudCreatedById.Length > 0 Then
            strRestriction += IIf(strRestriction = "", "", " and ")
            strRestriction += " " & strTableName & (".CreatedById = '" & (gudCreatedById.Replace("'", "''") & "'"))
        End If

        If dtModificationDate <> #1/1/1900# Then
            strRestriction += IIf(strRestriction = "", "", " and ")
            strRestriction += " " & strTableName & (".ModificationDate = '" & (dtModificationDate & "'"))
        End If

        If gudModifyById.Length > 0 Then
            strRestriction += IIf(strRestriction = "", "", " and ")
            strRestriction += " " & strTableName & (".ModifyById = '" & (gudModifyById.Replace("'", "''") & "'"))
        End If

        If gudAccountId.Length > 0 Then
            strRestriction += IIf(strRestriction = "", "", " and ")
            strRestriction += " " & strTableName & (".AccountId = '" & (gudAccountId.Replace("'", "''") & "'"))
        End If

        If strStatus.Length > 0 Then
            strRestriction += IIf(strRestriction = "", "", " and ")
            strRestriction += " " & strTableName & (".StatusId in (Select StatusId from tblStatus where Name like '%" & (strStatus.Replace("'", "''") & "%')"))
        End If

        If strAccount.Length > 0 Then
            strRestriction += IIf(strRestriction = "", "", " and ")
            strRestriction += " " & strTableName & (".AccountId in (Select AccountId from tblAccount where Name like '%" & (strAccount.Replace("'", "''") & "%')"))
        End If

        If bWithOutDelete Then
            strRestriction += IIf(strRestriction = "", "", " and ")
            strRestriction += " " & strTableName & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If

        strSql += IIf(strRestriction = "", "", " where") & strRestriction


        strSql += " ORDER BY " & strTableName & ".CreationDate  DESC"
        ' The SQL goes to the inherited Search, and its list is returned as the function result.
        GetLicenses = Search(strSql)
    End Function

    ''' <summary>
    ''' Returns the date stored on the license, first bringing it to today's date from a time server
    ''' or, failing that, from the local clock.
    ''' </summary>
    Public Function GetExpiryDate(LicenseId As String) As DateTime
        Dim License As New License
        Dim Licenses As New Licenses
        Dim ComputerDate As New DateTime
        ' Assigning the short date string converts it back to a DateTime at midnight, so only the
        ' calendar day is compared below.
        ComputerDate = Date.Now.ToShortDateString
        ' Loads the license through a separate Licenses instance, which is also used for saving
        ' below.
        License = Licenses.GetById(LicenseId)
        ' When the stored date already equals today's date it is returned directly, with no
        ' network access or save.
        If ComputerDate = License.LocalSystemDate Then
            Return License.LocalSystemDate
        End If
        If ComputerDate <> License.LocalSystemDate Then
            Try
                ' Opens port 13 (the daytime protocol), where the server sends one text line with
                ' the current UTC time and closes the connection, so ReadToEnd returns.
                Dim Client As New TcpClient("time.nist.gov", 13)
                Dim Reader As New StreamReader(Client.GetStream())
                Dim result As String = Reader.ReadToEnd()
                ' Takes 17 characters from index 7, the part of the reply parsed below as
                ' "yy-MM-dd HH:mm:ss".
                Dim time As String = result.Substring(7, 17)
                ' AssumeUniversal treats the server time as UTC and, without AdjustToUniversal,
                ' the result is converted to local time, so the date taken below is the local
                ' calendar day.
                Dim dtServerTime As DateTime = DateTime.ParseExact(time, "yy-MM-dd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.AssumeUniversal)
                ' Round-tripping through ToShortDateString drops the time of day, keeping the
                ' stored value at midnight like ComputerDate.
                License.LocalSystemDate = DateTime.Parse(dtServerTime.ToShortDateString)
                License = Licenses.Save(License)
                Return License.LocalSystemDate
            Catch ex As Exception
                License.LocalSystemDate = ComputerDate
                License = Licenses.Save(License)
                Return License.LocalSystemDate
            End Try
        Else
            Return ComputerDate
        End If
    End Function

End Class
