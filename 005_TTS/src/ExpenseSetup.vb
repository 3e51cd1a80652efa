''' <summary>
''' ExpenseSetup holds one row of tblExpenseSetup: two display flags, a print footer, a status,
''' audit dates and user ids, and an account id, each behind a plain property. Four methods load the
''' related Status, creator, modifier and Account on first call and cache them in fields.
''' ExpenseSetups is built around an ExpenseSetup instance and turns optional filter arguments into
''' a SQL SELECT over that record's table. GetExpenseSetupDataTable returns a DataTable and can take
''' a column list and join clauses. GetExpenseSetups returns an ArrayList through the base Search.
''' Both methods share the same filter rules and sort the newest CreationDate first.
''' </summary>
Public Class ExpenseSetup
    Inherits BaseRecord

    Private m_gudExpenseSetupId As Guid
    Private m_bShowClientInExpenseSheet As Boolean = False
    Private m_bShowTaskinExpenseSheet As Boolean = False
    Private m_strExpenseSheetPrintFooter As String = ""
    Private m_gudStatusId As Guid
    ''' <summary>
    ''' Every date field starts at 1/1/1900, the same value the query methods read as "no filter on
    ''' this date".
    ''' </summary>
    Private m_dtStatusChangeDate As Date = #1/1/1900#
    Private m_dtCreationDate As Date = #1/1/1900#
    Private m_gudCreatedById As Guid
    Private m_dtModificationDate As Date = #1/1/1900#
    Private m_gudModifyById As Guid
    Private m_gudAccountId As Guid


    ''' <summary>
    ''' These caches are filled on the first call of Status, CreatedBy, ModifyBy or Account and are
    ''' never cleared, so setting StatusId, CreatedById, ModifyById or AccountId after a load leaves
    ''' the matching method returning the object it already loaded.
    ''' </summary>
    Private m_objStatus As Status
    Private m_objCreatedBy As Employee
    Private m_objModifyBy As Employee
    Private m_objAccount As Account

    ''' <summary>
    ''' Gives the base record code the table name and the primary field name it works with.
    ''' </summary>
    Sub New()
        m_strTableName = "tblExpenseSetup"
        m_strPrimaryFieldName = "AccountId"
    End Sub

    Public Property ExpenseSetupId() As Guid
        Get
            ExpenseSetupId = m_gudExpenseSetupId
        End Get

        Set(ByVal Value As Guid)
            m_gudExpenseSetupId = Value
        End Set
    End Property

    Public Property ShowClientInExpenseSheet() As Boolean
        Get
            ShowClientInExpenseSheet = m_bShowClientInExpenseSheet
        End Get

        Set(ByVal Value As Boolean)
            m_bShowClientInExpenseSheet = Value
        End Set
    End Property

    Public Property ShowTaskinExpenseSheet() As Boolean
        Get
            ShowTaskinExpenseSheet = m_bShowTaskinExpenseSheet
        End Get

        Set(ByVal Value As Boolean)
            m_bShowTaskinExpenseSheet = Value
        End Set
    End Property

    Public Property ExpenseSheetPrintFooter() As String
        Get
            ExpenseSheetPrintFooter = m_strExpenseSheetPrintFooter
        End Get

        Set(ByVal Value As String)
            m_strExpenseSheetPrintFooter = Value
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

    Public Property StatusChangeDate() As Date
        Get
            StatusChangeDate = m_dtStatusChangeDate
        End Get

        Set(ByVal Value As Date)
            m_dtStatusChangeDate = Value
        End Set
    End Property

    Public Property CreationDate() As Date
        Get
            CreationDate = m_dtCreationDate
        End Get

        Set(ByVal Value As Date)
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

    Public Property ModificationDate() As Date
        Get
            ModificationDate = m_dtModificationDate
        End Get

        Set(ByVal Value As Date)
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
    ''' Passes the status id as a string to Utilities.GetStatus and keeps the first element of the
    ''' list it returns. If that list is empty, the cache stays Nothing, and each later call queries
    ''' again.
    ''' </summary>
    Public Function Status() As Status
        If m_objStatus Is Nothing Then
            Dim arrList As New ArrayList
            arrList = Utilities.GetStatus(m_gudStatusId.ToString(), True, False, "")
            If arrList.Count > 0 Then
                m_objStatus = arrList(0)
            End If
        End If
        Status = m_objStatus
    End Function
    ''' <summary>
    ''' Looks up the creator through a new Employees collection. When GetById yields Nothing,
    ''' nothing is cached, so the next call looks it up again.
    ''' </summary>
    Public Function CreatedBy() As Employee
        If m_objCreatedBy Is Nothing Then
            Dim objEmployees As New Employees
            m_objCreatedBy = objEmployees.GetById(m_gudCreatedById.ToString)
        End If
        CreatedBy = m_objCreatedBy
    End Function
    ''' <summary>
    ''' Works the same way as CreatedBy, but keyed on ModifyById and using its own cache field.
    ''' </summary>
    Public Function ModifyBy() As Employee
        If m_objModifyBy Is Nothing Then
            Dim objEmployees As New Employees
            m_objModifyBy = objEmployees.GetById(m_gudModifyById.ToString)
        End If
        ModifyBy = m_objModifyBy
    End Function
    ''' <summary>
    ''' Works the same way as CreatedBy, but fetches through a new Accounts collection keyed on
    ''' AccountId.
    ''' </summary>
    Public Function Account() As Account
        If m_objAccount Is Nothing Then
            Dim objAccounts As New Accounts
            m_objAccount = objAccounts.GetById(m_gudAccountId.ToString)
        End If
        Account = m_objAccount
    End Function
   
    ''' <summary>
    ''' Base-class hook that stores a primary key value into ExpenseSetupId.
    ''' </summary>
    Public Overrides Sub SetId(ByVal PKId As System.Guid)
        ExpenseSetupId = PKId
    End Sub

    ''' <summary>
    ''' Always returns a new ExpenseSetup. Only when bClone is True is that instance passed to Clone
    ''' first; otherwise the caller gets a blank record holding the field defaults.
    ''' </summary>
    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
        Dim objExpenseSetup As New ExpenseSetup
        If bClone = True Then
            Clone(objExpenseSetup)
        End If
        Copy = objExpenseSetup
    End Function

    ''' <summary>
    ''' Returns the name of the collection class that pairs with this record.
    ''' </summary>
    Public Overrides Function GetTableLevelClassName() As String
        GetTableLevelClassName = "ExpenseSetups"
    End Function
End Class

Public Class ExpenseSetups
    Inherits BaseTable

    ''' <summary>
    ''' The ExpenseSetup passed to the base becomes objBaseRecordObject, whose GetTableName both
    ''' query methods use.
    ''' </summary>
    Sub New()
        MyBase.New(New ExpenseSetup)
    End Sub

    ''' <summary>
    ''' Builds the SQL in three parts: the SELECT list, then the joins, then the WHERE filters. Each
    ''' filter argument adds a clause only when it is non-empty, True, or a date other than
    ''' 1/1/1900.
    ''' </summary>
    Function GetExpenseSetupDataTable(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudExpenseSetupId As String = "", Optional ByVal bShowClientInExpenseSheet As Boolean = False, Optional ByVal bShowTaskinExpenseSheet As Boolean = False, Optional ByVal strExpenseSheetPrintFooter As String = "", Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As Date = #1/1/1900#, Optional ByVal dtCreationDate As Date = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As Date = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "", Optional ByVal strfield() As String = Nothing, Optional ByVal strJoin() As String = Nothing) As DataTable
        Dim dtReturnTable As DataTable
        Dim strSQL As String = " SELECT "
        Dim strTable As String = objBaseRecordObject.GetTableName
        Dim strWhere As String = ""
        ' With no field list, every column of the record's table is selected.
        If strfield Is Nothing Then
            strSQL &= " * FROM " & objBaseRecordObject.GetTableName
        Else

            ' select field list followed by FROM
            Dim nFieldIndex As Integer = 0
            ' The last name gets FROM appended and every other name gets a comma. For example,
            ' {"AccountId", "StatusId"} gives " SELECT AccountId, StatusId FROM " followed by the
            ' table name.
            For Each strFieldName As String In strfield
                If nFieldIndex = strfield.Count - 1 Then
                    strSQL &= strFieldName & " FROM " & objBaseRecordObject.GetTableName
                Else
                    strSQL &= strFieldName & ", "
                End If
                nFieldIndex = nFieldIndex + 1
            Next
        End If
        ' add Join 
        If Not strJoin Is Nothing Then
            ' Join texts are appended as given, in order, right after FROM and before WHERE, so
            ' each one must be a complete join clause.
            For Each strJoinType As String In strJoin
                strSQL &= " " & strJoinType
            Next
        End If
        ' add filter  
        If gudExpenseSetupId.Length > 0 Then
            ' Single quotes are doubled so the value stays inside the SQL literal. For example,
            ' O'Brien becomes 'O''Brien'.
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".ExpenseSetupId = '" & Replace(gudExpenseSetupId, "'", "''") & "'"
        End If
        ' Only True adds this filter, so False means "any value", not "= 0". There is no way to
        ' select only the rows where this flag is 0. The same holds for ShowTaskinExpenseSheet.
        If bShowClientInExpenseSheet Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".ShowClientInExpenseSheet = " & If(bShowClientInExpenseSheet, "1", "0") & ""
        End If
        If bShowTaskinExpenseSheet Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".ShowTaskinExpenseSheet = " & If(bShowTaskinExpenseSheet, "1", "0") & ""
        End If
        If strExpenseSheetPrintFooter.Length > 0 Then
            ' like '%text%' matches the footer text anywhere in the column.
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".ExpenseSheetPrintFooter like '%" & Replace(strExpenseSheetPrintFooter, "'", "''") & "%'"
        End If
        If gudStatusId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".StatusId = '" & Replace(gudStatusId, "'", "''") & "'"
        End If
        If dtStatusChangeDate <> #1/1/1900# Then
            ' The date is turned into ISO 8601 text in the invariant culture.
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If
        ' Date filters use exact equality, so a stored time of day must match the argument's time
        ' as well.
        If dtCreationDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If
        If gudCreatedById.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".CreatedById = '" & Replace(gudCreatedById, "'", "''") & "'"
        End If
        If dtModificationDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If
        If gudModifyById.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".ModifyById = '" & Replace(gudModifyById, "'", "''") & "'"
        End If
        If gudAccountId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".AccountId = '" & Replace(gudAccountId, "'", "''") & "'"
        End If
        If strStatus.Length > 0 Then
            ' Filters by status name rather than id: a row matches if its StatusId belongs to any
            ' tblStatus row whose Name contains the text.
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".StatusId in (Select StatusId from tblStatus where Name like '%" & Replace(strStatus, "'", "''") & "%')"
        End If
        If strAccount.Length > 0 Then
            ' Matches on account name in the same way, through tblAccount.
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".AccountId in (Select AccountId from tblAccount where Name like '%" & Replace(strAccount, "'", "''") & "%')"
        End If
        ' bWithOutDelete defaults to True, which drops rows carrying this fixed StatusId. Pass
        ' False to include them.
        If bWithOutDelete Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If
        ' " where" is added only when at least one filter was built. For example, gudAccountId "X"
        ' with the defaults gives " where tblX.AccountId = 'X' and  tblX.StatusId  <> '…'", where
        ' tblX stands for the table name.
        strSQL &= IIf(strWhere = "", "", " where") & strWhere
        ' Rows come back with the newest CreationDate first.
        strSQL &= " ORDER BY " & strTable & ".CreationDate  DESC"

        ' Only the first table of the returned DataSet is used.
        dtReturnTable = GetDataSet(strSQL).Tables(0)
        GetExpenseSetupDataTable = dtReturnTable
    End Function

    ''' <summary>
    ''' Applies the same filters as GetExpenseSetupDataTable, with the same rules, but always
    ''' selects every column and takes no join clauses.
    ''' </summary>
    Function GetExpenseSetups(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudExpenseSetupId As String = "", Optional ByVal bShowClientInExpenseSheet As Boolean = False, Optional ByVal bShowTaskinExpenseSheet As Boolean = False, Optional ByVal strExpenseSheetPrintFooter As String = "", Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As Date = #1/1/1900#, Optional ByVal dtCreationDate As Date = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As Date = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "") As ArrayList
        Dim strSQL As String = " SELECT * FROM " & objBaseRecordObject.GetTableName
        Dim strTable As String = objBaseRecordObject.GetTableName
        Dim strWhere As String = ""
        If gudExpenseSetupId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".ExpenseSetupId = '" & Replace(gudExpenseSetupId, "'", "''") & "'"
        End If
        If bShowClientInExpenseSheet Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".ShowClientInExpenseSheet = " & If(bShowClientInExpenseSheet, "1", "0") & ""
        End If
        If bShowTaskinExpenseSheet Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".ShowTaskinExpenseSheet = " & If(bShowTaskinExpenseSheet, "1", "0") & ""
        End If
        If strExpenseSheetPrintFooter.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".ExpenseSheetPrintFooter like '%" & Replace(strExpenseSheetPrintFooter, "'", "''") & "%'"
        End If
        If gudStatusId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".StatusId = '" & Replace(gudStatusId, "'", "''") & "'"
        End If
        If dtStatusChangeDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If
        If dtCreationDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If
        If gudCreatedById.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".CreatedById = '" & Replace(gudCreatedById, "'", "''") & "'"
        End If
        If dtModificationDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If
        If gudModifyById.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".ModifyById = '" & Replace(gudModifyById, "'", "''") & "'"
        End If
        If gudAccountId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".AccountId = '" & Replace(gudAccountId, "'", "''") & "'"
        End If
        If strStatus.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".StatusId in (Select StatusId from tblStatus where Name like '%" & Replace(strStatus, "'", "''") & "%')"
        End If
        If strAccount.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".AccountId in (Select AccountId from tblAccount where Name like '%" & Replace(strAccount, "'", "''") & "%')"
        End If
        If bWithOutDelete Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTable & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If
        strSQL &= IIf(strWhere = "", "", " where") & strWhere
        strSQL &= " ORDER BY " & strTable & ".CreationDate  DESC"

        ' The finished SQL is passed to the base Search, whose ArrayList is returned as is.
        GetExpenseSetups = Search(strSQL)
    End Function


End Class
