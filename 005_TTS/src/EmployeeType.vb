' Models one employee-type row and a collection class that queries the same table. EmployeeType
' holds the column values as plain properties and looks up its related status, creating and
' modifying employees, and account from their ids on first use, caching each result in a private
' field. EmployeeTypes builds SQL text from optional filter arguments, where an empty string or
' the sentinel date means no filter, and joins the chosen conditions with "and". It returns either
' a DataTable or the list produced by Search. Both query methods add the same conditions in the
' same order, so a filter changed in one should be changed in the other.
Imports TTS
Imports TTSL
Namespace Global.TTS
''' <summary>
''' Represents a single employeeType
''' </summary>
Public Class EmployeeType
    Inherits BaseRecord

    Dim m_gudEmployeeTypeId As Guid
    Dim m_strName As String = ""
    Dim m_bIsVendor As Boolean = False
    Dim m_gudStatusId As Guid
    ''' <summary>
    ''' Dates default to the same value the query methods below treat as meaning no date filter.
    ''' </summary>
    Dim m_dtStatusChangeDate As DateTime = New DateTime(1900, 1, 1)
    Dim m_dtCreationDate As DateTime = New DateTime(1900, 1, 1)
    Dim m_gudCreatedById As Guid
    Dim m_dtModificationDate As DateTime = New DateTime(1900, 1, 1)
    Dim m_gudModifyById As Guid
    Dim m_gudAccountId As Guid
    ''' <summary>
    ''' Related objects are cached here on the first call of Status, CreatedBy, ModifyBy and
    ''' Account. Changing the matching id property does not clear them, so those methods keep
    ''' returning the object loaded for the earlier id.
    ''' </summary>
    Dim m_objStatus As Status
    Dim m_objCreatedBy As Employee
    Dim m_objModifyBy As Employee
    Dim m_objAccount As Account

    ''' <summary>
    ''' Stores the table name and key column name for this record type in the inherited fields.
    ''' </summary>
    Sub New()
        MyBase.New()
        m_strTableName = "tblEmployeeType"
        m_strPrimaryFieldName = "EmployeeTypeId"
    End Sub

    Public Property EmployeeTypeId() As Guid
        Get
            EmployeeTypeId = m_gudEmployeeTypeId
        End Get
        Set(ByVal Value As Guid)
            m_gudEmployeeTypeId = Value
        End Set
    End Property

    Public Property Name() As String
        Get
            Name = m_strName
        End Get
        Set(ByVal Value As String)
            m_strName = Value
        End Set
    End Property

    Public Property IsVendor() As Boolean
        Get
            IsVendor = m_bIsVendor
        End Get
        Set(ByVal Value As Boolean)
            m_bIsVendor = Value
        End Set
    End Property

    Public Property StatusId() As Guid
        Get
            StatusId = m_gudStatusId
        End Get
        Set(ByVal Value As Guid)
            m_gudStatusId = Value
        End Set
    End Property

    Public Property StatusChangeDate() As DateTime
        Get
            StatusChangeDate = m_dtStatusChangeDate
        End Get
        Set(ByVal Value As DateTime)
            m_dtStatusChangeDate = Value
        End Set
    End Property

    Public Property CreationDate() As DateTime
        Get
            CreationDate = m_dtCreationDate
        End Get
        Set(ByVal Value As DateTime)
            m_dtCreationDate = Value
        End Set
    End Property

    Public Property CreatedById() As Guid
        Get
            CreatedById = m_gudCreatedById
        End Get
        Set(ByVal Value As Guid)
            m_gudCreatedById = Value
        End Set
    End Property

    Public Property ModificationDate() As DateTime
        Get
            ModificationDate = m_dtModificationDate
        End Get
        Set(ByVal Value As DateTime)
            m_dtModificationDate = Value
        End Set
    End Property

    Public Property ModifyById() As Guid
        Get
            ModifyById = m_gudModifyById
        End Get
        Set(ByVal Value As Guid)
            m_gudModifyById = Value
        End Set
    End Property

    Public Property AccountId() As Guid
        Get
            AccountId = m_gudAccountId
        End Get
        Set(ByVal Value As Guid)
            m_gudAccountId = Value
        End Set
    End Property

    ''' <summary>
    ''' Looks the status up by StatusId on the first call and keeps the first entry of the returned
    ''' list.
    ''' </summary>
    Public Function Status() As Status
        If m_objStatus Is Nothing Then
            Dim objStatuses As New ArrayList
            ' The id is passed in its string form, and the other arguments to GetStatus are fixed
            ' here; the ArrayList created on the line above is replaced by this result.
            objStatuses = Utilities.GetStatus(m_gudStatusId.ToString, True, False, "")
            ' When the lookup returns no entries the cache stays Nothing, so the method returns
            ' Nothing and queries again on the next call.
            If objStatuses.Count > 0 Then
                m_objStatus = CType(objStatuses(0), Status)
            End If
        End If
        Return m_objStatus
    End Function

    ''' <summary>
    ''' Loads the creating employee through Employees.GetById, passing CreatedById as a string, and
    ''' caches it. ModifyBy and Account follow the same pattern with their own ids.
    ''' </summary>
    Public Function CreatedBy() As Employee
        If m_objCreatedBy Is Nothing Then
            Dim objEmployees As New Employees
            m_objCreatedBy = CType(objEmployees.GetById(m_gudCreatedById.ToString), Employee)
        End If
        Return m_objCreatedBy
    End Function

    Public Function ModifyBy() As Employee
        If m_objModifyBy Is Nothing Then
            Dim objEmployees As New Employees
            m_objModifyBy = CType(objEmployees.GetById(m_gudModifyById.ToString), Employee)
        End If
        Return m_objModifyBy
    End Function

    Public Function Account() As Account
        If m_objAccount Is Nothing Then
            Dim objAccounts As New Accounts
            m_objAccount = CType(objAccounts.GetById(m_gudAccountId.ToString), Account)
        End If
        Return m_objAccount
    End Function

    ''' <summary>
    ''' Lets base code set the primary key by writing it into EmployeeTypeId.
    ''' </summary>
    Public Overrides Sub SetId(ByVal PKId As System.Guid)
        Me.EmployeeTypeId = PKId
    End Sub

    ''' <summary>
    ''' Always returns a new EmployeeType. Clone is applied to it only when bClone is True;
    ''' otherwise the caller gets a blank record holding the default field values.
    ''' </summary>
    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
        Dim objRET As New EmployeeType
        If bClone Then Clone(objRET)
        Return objRET
    End Function

    ''' <summary>
    ''' Returns the name of the collection class paired with this record.
    ''' </summary>
    Public Overrides Function GetTableLevelClassName() As String
        Return "EmployeeTypes"
    End Function

End Class

''' <summary>
''' Represents a collection of EmployeeType objects
''' </summary>
Public Class EmployeeTypes
    Inherits BaseTable

    ''' <summary>
    ''' Hands the base class a new blank EmployeeType. The query methods below get the table name
    ''' from objBaseRecordObject.GetTableName.
    ''' </summary>
    Sub New()
        MyBase.New(New EmployeeType)
    End Sub

    ''' <summary>
    ''' Builds a SELECT with an optional column list, optional raw join text and any filters whose
    ''' arguments are set. Rows are ordered with the newest CreationDate first, and the method
    ''' returns the first table of the result.
    ''' </summary>
    Public Function GetEmployeeTypeDataTable(Optional ByVal bWithOutDelete As Boolean = True, _
                            Optional ByVal gudEmployeeTypeId As String = "", _
                            Optional ByVal strName As String = "", _
                            Optional ByVal bIsVendor As Boolean = Nothing, _
                            Optional ByVal gudStatusId As String = "", _
                            Optional ByVal dtStatusChangeDate As DateTime = #1/1/1900#, _
                            Optional ByVal dtCreationDate As DateTime = #1/1/1900#, _
                            Optional ByVal gudCreatedById As String = "", _
                            Optional ByVal dtModificationDate As DateTime = #1/1/1900#, _
                            Optional ByVal gudModifyById As String = "",
                            Optional ByVal gudAccountId As String = "",
                            Optional ByVal strStatus As String = "",
                            Optional ByVal strAccount As String = "",
                            Optional ByVal strfield() As String = Nothing,
                           Optional ByVal strJoin() As String = Nothing) As DataTable

        Dim dtTable As DataTable
        Dim strSQL As String = " SELECT "
        Dim strTableName As String = objBaseRecordObject.GetTableName
        Dim strANDLogic As String = ""

        ' Without a field list every column is selected. Otherwise the names are joined with ", "
        ' and FROM follows the last one, so {"Name", "IsVendor"} gives "SELECT Name, IsVendor
        ' FROM" plus the table name.
        If strfield Is Nothing Then
            strSQL = strSQL & " * FROM " & objBaseRecordObject.GetTableName
        Else
            Dim intCount As Int32 = 0
            For Each strFieldname In strfield
                If intCount = strfield.Count - 1 Then
                    strSQL = strSQL & strFieldname & " FROM " & objBaseRecordObject.GetTableName
                Else
                    strSQL = strSQL & strFieldname & ", "
                End If
                intCount = intCount + 1
            Next
        End If

        ' Each join entry is appended verbatim after a space, between FROM and any where clause,
        ' so every entry must be a complete SQL fragment.
        If Not strJoin Is Nothing Then
            For Each strFieldname In strJoin
                strSQL = strSQL & " " & strFieldname
            Next
        End If

        ' Each filter first appends " and " if a condition already exists, then adds its own
        ' condition qualified with the table name. Single quotes in text values are doubled.
        If gudEmployeeTypeId.Length > 0 Then
            strANDLogic = CType(strANDLogic + IIf(strANDLogic = "", "", " and "), String)
            strANDLogic = strANDLogic & " " & strTableName & ".EmployeeTypeId = '" & gudEmployeeTypeId.Replace("'", "''") & "'"
        End If
        ' Name matches as a substring through like '%value%'.
        If strName.Length > 0 Then
            strANDLogic = CType(strANDLogic + IIf(strANDLogic = "", "", " and "), String)
            strANDLogic = strANDLogic & " " & strTableName & ".Name like '%" & strName.Replace("'", "''") & "%'"
        End If
        ' The default for bIsVendor is False, so this condition is added only when True is passed,
        ' giving IsVendor = 1. Passing False adds no IsVendor condition.
        If bIsVendor Then
            strANDLogic = CType(strANDLogic + IIf(strANDLogic = "", "", " and "), String)
            strANDLogic = strANDLogic & " " & strTableName & ".IsVendor = " & If(bIsVendor, "1", "0") & ""
        End If
        If gudStatusId.Length > 0 Then
            strANDLogic = CType(strANDLogic + IIf(strANDLogic = "", "", " and "), String)
            strANDLogic = strANDLogic & " " & strTableName & ".StatusId = '" & gudStatusId.Replace("'", "''") & "'"
        End If
        ' A date filter is skipped when its argument equals the sentinel default. Otherwise the
        ' column must equal the value exactly as formatted by Utilities.SqlDate.
        If dtStatusChangeDate <> New DateTime(1900, 1, 1) Then
            strANDLogic = CType(strANDLogic + IIf(strANDLogic = "", "", " and "), String)
            strANDLogic = strANDLogic & " " & strTableName & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If
        If dtCreationDate <> New DateTime(1900, 1, 1) Then
            strANDLogic = CType(strANDLogic + IIf(strANDLogic = "", "", " and "), String)
            strANDLogic = strANDLogic & " " & strTableName & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If
        If gudCreatedById.Length > 0 Then
            strANDLogic = CType(strANDLogic + IIf(strANDLogic = "", "", " and "), String)
            strANDLogic = strANDLogic & " " & strTableName & ".CreatedById = '" & gudCreatedById.Replace("'", "''") & "'"
        End If
        If dtModificationDate <> New DateTime(1900, 1, 1) Then
            strANDLogic = CType(strANDLogic + IIf(strANDLogic = "", "", " and "), String)
            strANDLogic = strANDLogic & " " & strTableName & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If
        If gudModifyById.Length > 0 Then
            strANDLogic = CType(strANDLogic + IIf(strANDLogic = "", "", " and "), String)
            strANDLogic = strANDLogic & " " & strTableName & ".ModifyById = '" & gudModifyById.Replace("'", "''") & "'"
        End If
        If gudAccountId.Length > 0 Then
            strANDLogic = CType(strANDLogic + IIf(strANDLogic = "", "", " and "), String)
            strANDLogic = strANDLogic & " " & strTableName & ".AccountId = '" & gudAccountId.Replace("'", "''") & "'"
        End If
        ' The status and account name filters use subqueries that select the ids whose Name
        ' contains the given text.
        If strStatus.Length > 0 Then
            strANDLogic = CType(strANDLogic + IIf(strANDLogic = "", "", " and "), String)
            strANDLogic = strANDLogic & " " & strTableName & ".StatusId in (Select StatusId from tblStatus where Name like '%" & strStatus.Replace("'", "''") & "%')"
        End If
        If strAccount.Length > 0 Then
            strANDLogic = CType(strANDLogic + IIf(strANDLogic = "", "", " and "), String)
            strANDLogic = strANDLogic & " " & strTableName & ".AccountId in (Select AccountId from tblAccount where Name like '%" & strAccount.Replace("'", "''") & "%')"
        End If
        ' On by default, this excludes rows whose StatusId equals one fixed status id. Pass False
        ' to include those rows.
        If bWithOutDelete = True Then
            strANDLogic = CType(strANDLogic + IIf(strANDLogic = "", "", " and "), String)
            strANDLogic = strANDLogic & " " & strTableName & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If
        ' The where keyword is added only when at least one condition exists. With strName "Dev"
        ' and every other argument at its default, the clause becomes where, then the Name like
        ' '%Dev%' condition, then and, then the fixed StatusId exclusion.
        strSQL = strSQL + IIf(strANDLogic = "", "", " where") + strANDLogic
        strSQL = strSQL & " ORDER BY " & strTableName & ".CreationDate  DESC"
        ' Only the first table of the returned DataSet is used.
        dtTable = BaseTable.GetDataSet(strSQL).Tables(0)
        Return dtTable
    End Function

    ''' <summary>
    ''' Applies the same filters as GetEmployeeTypeDataTable. It always selects every column, adds
    ''' no join, and returns the list that Search builds from the query.
    ''' </summary>
    Public Function GetEmployeeTypes(Optional ByVal bWithOutDelete As Boolean = True, _
                            Optional ByVal gudEmployeeTypeId As String = "", _
                            Optional ByVal strName As String = "", _
                            Optional ByVal bIsVendor As Boolean = Nothing, _
                            Optional ByVal gudStatusId As String = "", _
                            Optional ByVal dtStatusChangeDate As DateTime = #1/1/1900#, _
                            Optional ByVal dtCreationDate As DateTime = #1/1/1900#, _
                            Optional ByVal gudCreatedById As String = "", _
                            Optional ByVal dtModificationDate As DateTime = #1/1/1900#, _
                            Optional ByVal gudModifyById As String = "",
                            Optional ByVal gudAccountId As String = "",
                            Optional ByVal strStatus As String = "",
                            Optional ByVal strAccount As String = "") As ArrayList

        Dim strSQL As String = " SELECT * FROM " & objBaseRecordObject.GetTableName

        Dim strTableName As String = objBaseRecordObject.GetTableName
        Dim strANDLogic As String = ""


        If gudEmployeeTypeId.Length > 0 Then
            strANDLogic = CType(strANDLogic + IIf(strANDLogic = "", "", " and "), String)
            strANDLogic = strANDLogic & " " & strTableName & ".EmployeeTypeId = '" & gudEmployeeTypeId.Replace("'", "''") & "'"
        End If
        If strName.Length > 0 Then
            strANDLogic = CType(strANDLogic + IIf(strANDLogic = "", "", " and "), String)
            strANDLogic = strANDLogic & " " & strTableName & ".Name like '%" & strName.Replace("'", "''") & "%'"
        End If
        If bIsVendor Then
            strANDLogic = CType(strANDLogic + IIf(strANDLogic = "", "", " and "), String)
            strANDLogic = strANDLogic & " " & strTableName & ".IsVendor = " & If(bIsVendor, "1", "0") & ""
        End If
        If gudStatusId.Length > 0 Then
            strANDLogic = CType(strANDLogic + IIf(strANDLogic = "", "", " and "), String)
            strANDLogic = strANDLogic & " " & strTableName & ".StatusId = '" & gudStatusId.Replace("'", "''") & "'"
        End If
        If dtStatusChangeDate <> New DateTime(1900, 1, 1) Then
            strANDLogic = CType(strANDLogic + IIf(strANDLogic = "", "", " and "), String)
            strANDLogic = strANDLogic & " " & strTableName & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If
        If dtCreationDate <> New DateTime(1900, 1, 1) Then
            strANDLogic = CType(strANDLogic + IIf(strANDLogic = "", "", " and "), String)
            strANDLogic = strANDLogic & " " & strTableName & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If
        If gudCreatedById.Length > 0 Then
            strANDLogic = CType(strANDLogic + IIf(strANDLogic = "", "", " and "), String)
            strANDLogic = strANDLogic & " " & strTableName & ".CreatedById = '" & gudCreatedById.Replace("'", "''") & "'"
        End If
        If dtModificationDate <> New DateTime(1900, 1, 1) Then
            strANDLogic = CType(strANDLogic + IIf(strANDLogic = "", "", " and "), String)
            strANDLogic = strANDLogic & " " & strTableName & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If
        If gudModifyById.Length > 0 Then
            strANDLogic = CType(strANDLogic + IIf(strANDLogic = "", "", " and "), String)
            strANDLogic = strANDLogic & " " & strTableName & ".ModifyById = '" & gudModifyById.Replace("'", "''") & "'"
        End If
        If gudAccountId.Length > 0 Then
            strANDLogic = CType(strANDLogic + IIf(strANDLogic = "", "", " and "), String)
            strANDLogic = strANDLogic & " " & strTableName & ".AccountId = '" & gudAccountId.Replace("'", "''") & "'"
        End If
        If strStatus.Length > 0 Then
            strANDLogic = CType(strANDLogic + IIf(strANDLogic = "", "", " and "), String)
            strANDLogic = strANDLogic & " " & strTableName & ".StatusId in (Select StatusId from tblStatus where Name like '%" & strStatus.Replace("'", "''") & "%')"
        End If
        If strAccount.Length > 0 Then
            strANDLogic = CType(strANDLogic + IIf(strANDLogic = "", "", " and "), String)
            strANDLogic = strANDLogic & " " & strTableName & ".AccountId in (Select AccountId from tblAccount where Name like '%" & strAccount.Replace("'", "''") & "%')"
        End If
        If bWithOutDelete = True Then
            strANDLogic = CType(strANDLogic + IIf(strANDLogic = "", "", " and "), String)
            strANDLogic = strANDLogic & " " & strTableName & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If
        strSQL = CType(strSQL + IIf(strANDLogic = "", "", " where") + strANDLogic, String)
        strSQL = strSQL & " ORDER BY " & strTableName & ".CreationDate  DESC"

        Return Search(strSQL)

    End Function

    ''' <summary>
    ''' Returns the highest ID among this account's rows, leaving out rows that have the fixed
    ''' status id. isnull makes the result 0 when the account has no such rows.
    ''' </summary>
    Public Function IDCheck(ByVal strAccountId As String) As Integer
        Dim strSQL As String
        strSQL = " Select isnull(MAX(ID),0) AS ID  from " & objBaseRecordObject.GetTableName & " where statusId <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'  and AccountId = '" & strAccountId.ToString.Replace("'", "''") & "'"
        Dim dtTable As DataTable = GetDataSet(strSQL).Tables(0)
        ' The aggregate query always returns one row, so Rows(0) is read directly and converted to
        ' Integer.
        IDCheck = CType(dtTable.Rows(0).Item("ID"), Integer)
    End Function
End Class
End Namespace
