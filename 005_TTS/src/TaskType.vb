Option Explicit On

''' <summary>
''' Holds one tblTaskType row as typed fields, plus related Status, Employee and Account objects
''' that are looked up on demand from the stored Guid keys. A key and its cached object are kept
''' separately: setting StatusId, CreatedById, ModifyById or AccountId after the matching accessor
''' has run does not clear the cached object, so that accessor keeps returning the earlier one.
''' </summary>
Public Class TaskType
    Inherits BaseRecord

    'local variable(s) to hold property value(s)
    Private m_gudTaskTypeId As System.Guid 'local copy
    ''' <summary>
    ''' A plain integer number kept apart from the Guid primary key; TaskTypes.IDCheck tests whether
    ''' one is in use within an account and returns the highest one in use.
    ''' </summary>
    Private m_intID As Integer = 0 'local copy
    Private m_strName As String = "" 'local copy
    Private m_gudStatusId As System.Guid 'local copy
    ''' <summary>
    ''' Each date field starts at the value built here rather than DateTime.MinValue, so an
    ''' unassigned date always holds this fixed value.
    ''' </summary>
    Private m_dtStatusChangeDate As System.DateTime = New System.DateTime(1899, 12, 30, 0, 0, 0) 'local copy
    Private m_dtCreationDate As System.DateTime = New System.DateTime(1899, 12, 30, 0, 0, 0) 'local copy
    Private m_gudCreatedById As System.Guid 'local copy
    Private m_dtModificationDate As System.DateTime = New System.DateTime(1899, 12, 30, 0, 0, 0) 'local copy
    Private m_gudModifyById As System.Guid
    Private m_gudAccountId As System.Guid
    ''' <summary>
    ''' Each cache below stays Nothing until its accessor first gets a non-Nothing result, and is
    ''' then reused on every later call.
    ''' </summary>
    Private m_objStatus As Status
    Private m_objCreatedBy As Employee
    Private m_objModifyBy As Employee
    Private m_objAccount As Account
    ''' <summary>
    ''' The table and primary field names go into inherited fields, and the TaskTypes queries read
    ''' the table name back through GetTableName.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        m_strTableName = "tblTaskType"
        m_strPrimaryFieldName = "TaskTypeId"
    End Sub

    Public Property TaskTypeId() As System.Guid
        Get
            Return m_gudTaskTypeId
        End Get
        Set(ByVal Value As System.Guid)
            m_gudTaskTypeId = Value
        End Set
    End Property

    Public Property ID() As Integer
        Get
            Return m_intID
        End Get
        Set(ByVal Value As Integer)
            m_intID = Value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return m_strName
        End Get
        Set(ByVal Value As String)
            m_strName = Value
        End Set
    End Property

    Public Property StatusId() As System.Guid
        Get
            Return m_gudStatusId
        End Get
        Set(ByVal Value As System.Guid)
            m_gudStatusId = Value
        End Set
    End Property

    Public Property StatusChangeDate() As System.DateTime
        Get
            Return m_dtStatusChangeDate
        End Get
        Set(ByVal Value As System.DateTime)
            m_dtStatusChangeDate = Value
        End Set
    End Property

    Public Property CreationDate() As System.DateTime
        Get
            Return m_dtCreationDate
        End Get
        Set(ByVal Value As System.DateTime)
            m_dtCreationDate = Value
        End Set
    End Property

    Public Property CreatedById() As System.Guid
        Get
            Return m_gudCreatedById
        End Get
        Set(ByVal Value As System.Guid)
            m_gudCreatedById = Value
        End Set
    End Property

    Public Property ModificationDate() As System.DateTime
        Get
            Return m_dtModificationDate
        End Get
        Set(ByVal Value As System.DateTime)
            m_dtModificationDate = Value
        End Set
    End Property

    Public Property ModifyById() As System.Guid
        Get
            Return m_gudModifyById
        End Get
        Set(ByVal Value As System.Guid)
            m_gudModifyById = Value
        End Set
    End Property

    Public Property AccountId() As System.Guid
        Get
            Return m_gudAccountId
        End Get
        Set(ByVal Value As System.Guid)
            m_gudAccountId = Value
        End Set
    End Property

    ''' <summary>
    ''' Passes the status Guid as a string to Utilities.GetStatus and keeps only the first item of
    ''' the list it returns.
    ''' </summary>
    Public Function Status() As Status
        If m_objStatus Is Nothing Then
            Dim alStatus As New ArrayList
            alStatus = Utilities.GetStatus(m_gudStatusId.ToString(), True, False, "")
            ' When the list is empty the cache stays Nothing, so each later call queries again
            ' until a status is found.
            If alStatus.Count > 0 Then
                m_objStatus = CType(alStatus(0), Status)
            End If
        End If
        Return m_objStatus
    End Function

    ''' <summary>
    ''' Looks up the creator by passing the Guid as a string to Employees.GetById. If the lookup
    ''' gives Nothing, the cache stays empty and the next call repeats it.
    ''' </summary>
    Public Function CreatedBy() As Employee
        If m_objCreatedBy Is Nothing Then
            Dim objEmployees As New Employees
            m_objCreatedBy = CType(objEmployees.GetById(m_gudCreatedById.ToString), Employee)
        End If
        Return m_objCreatedBy

    End Function

    ''' <summary>
    ''' Follows the same lookup-and-cache pattern as CreatedBy, keyed by ModifyById instead.
    ''' </summary>
    Public Function ModifyBy() As Employee
        If m_objModifyBy Is Nothing Then
            Dim objEmployees As New Employees
            m_objModifyBy = CType(objEmployees.GetById(m_gudModifyById.ToString), Employee)
        End If
        Return m_objModifyBy
    End Function

    ''' <summary>
    ''' Looks up the owning account through Accounts.GetById and caches it the same way as the
    ''' employee accessors.
    ''' </summary>
    Public Function Account() As Account
        If m_objAccount Is Nothing Then
            Dim objAccounts As New Accounts
            m_objAccount = CType(objAccounts.GetById(m_gudAccountId.ToString), Account)
        End If
        Return m_objAccount
    End Function

    ''' <summary>
    ''' Overrides the BaseRecord member, so a primary key supplied through the base type is stored
    ''' in TaskTypeId.
    ''' </summary>
    Public Overrides Sub SetId(ByVal PKId As System.Guid)
        TaskTypeId = PKId
    End Sub

    ''' <summary>
    ''' Always returns a new TaskType with the constructor defaults. Only when bClone is True does
    ''' the inherited Clone fill it from this instance; otherwise the caller gets a blank record for
    ''' the same table.
    ''' </summary>
    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
        Dim alDup As New TaskType
        If bClone Then
            Clone(alDup)
        End If
        Return alDup
    End Function

    ''' <summary>
    '''  Return Complete TableLevel ClassName
    ''' </summary>
    Public Overrides Function GetTableLevelClassName() As String
        ' The returned name matches the TaskTypes collection class declared below.
        Return "TaskTypes"
    End Function
End Class

''' <summary>
''' Builds SQL against the table name of the TaskType handed to the base constructor, and returns
''' results either as a DataTable or through the inherited Search.
''' </summary>
Public Class TaskTypes
    Inherits BaseTable

    Sub New()
        MyBase.New(New TaskType())
    End Sub

    ''' <summary>
    ''' Each optional filter left at its default adds no condition, and every supplied filter is
    ''' joined to the others with AND. Numeric IDs count as given only when above 0, strings only
    ''' when non-empty, and dates only when they differ from #1/1/1900#.
    ''' </summary>
    Public Function GetTaskTypeDataTable(Optional ByVal bWithOutDelete As Boolean = True, _
    Optional ByVal gudTaskTypeId As String = "", _
        Optional ByVal intID As Integer = 0, _
        Optional ByVal strName As String = "", _
        Optional ByVal gudStatusId As String = "", _
        Optional ByVal dtStatusChangeDate As System.DateTime = #1/1/1900#, _
        Optional ByVal dtCreationDate As System.DateTime = #1/1/1900#, _
        Optional ByVal gudCreatedById As String = "", _
        Optional ByVal dtModificationDate As System.DateTime = #1/1/1900#, _
        Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "", _
            Optional ByVal strfield() As String = Nothing, Optional ByVal strJoin() As String = Nothing) As DataTable

        'Get strSQL
        Dim strSQL As String = " SELECT "
        ' The table name is put in front of every column in the conditions, so tables added
        ' through strJoin cannot make column names ambiguous.
        Dim strTable As String = objBaseRecordObject.GetTableName()
        Dim strWhere As String = ""
        Dim intCount As Integer

        ' With no column list the query selects every column. Otherwise the items are joined with
        ' ", " and the last one is followed by FROM; an empty array runs the loop zero times and
        ' adds no FROM at all.
        If strfield Is Nothing Then
            strSQL &= " * FROM " & objBaseRecordObject.GetTableName()
        Else
            intCount = 0

            For Each strFd As String In strfield
                ' For example, strfield {"Name", "ID"} gives " SELECT Name, ID FROM tblTaskType".
                If (intCount = strfield.Count - 1) Then
                    strSQL &= strFd & " FROM " & objBaseRecordObject.GetTableName()
                Else
                    strSQL &= strFd & ", "
                End If

                intCount += 1
            Next
        End If

        ' Each join string is added after FROM and before WHERE, separated by one space, so the
        ' caller must give the whole join clause, including its ON part.
        If Not strJoin Is Nothing Then
            For Each strJoinTb As String In strJoin
                strSQL &= " " & strJoinTb
            Next
        End If

        'TaskTypeId

        If gudTaskTypeId.Length > 0 Then
            ' The IIf puts " and " in front of every condition except the first; this pattern
            ' repeats for each filter below.
            strWhere &= IIf(strWhere = "", "", " and ")
            ' Doubling single quotes keeps the value inside one SQL string literal. The Guid is
            ' compared as text.
            strWhere &= " " & strTable & ".TaskTypeId = '" & gudTaskTypeId.Replace("'", "''") & "'"
        End If

        'ID

        If intID > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ")
            ' The integer is joined into the SQL as is, with no quotes.
            strWhere &= " " & strTable & ".ID = " & intID & ""
        End If


        'Name

        If strName.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ")
            ' The name is a substring match: "ab" matches any name containing "ab". Any % or _ in
            ' the input keeps its LIKE meaning.
            strWhere &= " " & strTable & ".Name like '%" & strName.Replace("'", "''") & "%'"
        End If

        'StatusId

        If gudStatusId.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ")
            strWhere &= " " & strTable & ".StatusId = '" & gudStatusId.Replace("'", "''") & "'"
        End If

        'StatusChangeDate

        If dtStatusChangeDate <> #1/1/1900# Then
            strWhere &= IIf(strWhere = "", "", " and ")
            ' Matches only rows whose value equals the string that Utilities.SqlDate produces; the
            ' same rule holds for the other two date filters.
            strWhere &= " " & strTable & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If

        'CreationDate

        If dtCreationDate <> #1/1/1900# Then
            strWhere &= IIf(strWhere = "", "", " and ")
            strWhere &= " " & strTable & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If

        'CreatedById

        If gudCreatedById.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ")
            strWhere &= " " & strTable & ".CreatedById = '" & gudCreatedById.Replace("'", "''") & "'"
        End If

        'ModificationDate

        If dtModificationDate <> #1/1/1900# Then
            strWhere &= IIf(strWhere = "", "", " and ")
            strWhere &= " " & strTable & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If

        'ModifyById

        If gudModifyById.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ")
            strWhere &= " " & strTable & ".ModifyById = '" & gudModifyById.Replace("'", "''") & "'"
        End If

        'AccountId 
        If gudAccountId.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ")
            strWhere &= " " & strTable & ".AccountId = '" & gudAccountId.Replace("'", "''") & "'"
        End If

        'strStatus
        If strStatus.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ")
            ' Filters by status name through a subquery on tblStatus, so a row passes if its
            ' status name contains the text anywhere.
            strWhere &= " " & strTable & ".StatusId in (Select StatusId from tblStatus where Name like '%" & strStatus.Replace("'", "''") & "%')"
        End If

        'strAccount
        If strAccount.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ")
            ' Filters by account name through a subquery on tblAccount, using the same
            ' contains-anywhere match.
            strWhere &= " " & strTable & ".AccountId in (Select AccountId from tblAccount where Name like '%" & strAccount.Replace("'", "''") & "%')"
        End If

        ' With the default True, rows whose StatusId equals this fixed Guid are left out; pass
        ' False to include them.
        If bWithOutDelete Then
            strWhere &= IIf(strWhere = "", "", " and ")
            strWhere &= " " & strTable & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If

        ' Trace with only strName = "ab": " SELECT  * FROM tblTaskType where tblTaskType.Name like
        ' '%ab%' and  tblTaskType.StatusId  <> '…'" followed by the ORDER BY.
        strSQL &= IIf(strWhere = "", "", " where") & strWhere
        ' Newest rows come first.
        strSQL &= " ORDER BY " & strTable & ".CreationDate  DESC"


        ' Only the first table of the returned DataSet is used.
        Dim ds As DataSet = BaseTable.GetDataSet(strSQL)
        Return ds.Tables(0)
    End Function

    ''' <summary>
    ''' Applies the same filters as GetTaskTypeDataTable but always selects every column with no
    ''' joins, and hands the SQL to the inherited Search instead of returning a DataTable. A filter
    ''' change must be made in both methods.
    ''' </summary>
    Public Function GetTaskTypes(Optional ByVal bWithOutDelete As Boolean = True, _
        Optional ByVal gudTaskTypeId As String = "", _
        Optional ByVal intID As Integer = 0, _
        Optional ByVal strName As String = "", _
        Optional ByVal gudStatusId As String = "", _
        Optional ByVal dtStatusChangeDate As System.DateTime = #1/1/1900#, _
        Optional ByVal dtCreationDate As System.DateTime = #1/1/1900#, _
        Optional ByVal gudCreatedById As String = "", _
        Optional ByVal dtModificationDate As System.DateTime = #1/1/1900#, _
        Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "") As ArrayList

        'Get strSQL
        Dim strSQL As String = " SELECT * FROM " & objBaseRecordObject.GetTableName()
        Dim strTable As String = objBaseRecordObject.GetTableName()
        Dim strWhere As String = ""


        'TaskTypeId

        If gudTaskTypeId.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ")
            strWhere &= " " & strTable & ".TaskTypeId = '" & gudTaskTypeId.Replace("'", "''") & "'"
        End If

        'ID

        If intID > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ")
            strWhere &= " " & strTable & ".ID = " & intID & ""
        End If


        'Name

        If strName.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ")
            strWhere &= " " & strTable & ".Name like '%" & strName.Replace("'", "''") & "%'"
        End If

        'StatusId

        If gudStatusId.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ")
            strWhere &= " " & strTable & ".StatusId = '" & gudStatusId.Replace("'", "''") & "'"
        End If

        'StatusChangeDate

        If dtStatusChangeDate <> #1/1/1900# Then
            strWhere &= IIf(strWhere = "", "", " and ")
            strWhere &= " " & strTable & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If

        'CreationDate

        If dtCreationDate <> #1/1/1900# Then
            strWhere &= IIf(strWhere = "", "", " and ")
            strWhere &= " " & strTable & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If

        'CreatedById

        If gudCreatedById.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ")
            strWhere &= " " & strTable & ".CreatedById = '" & gudCreatedById.Replace("'", "''") & "'"
        End If

        'ModificationDate

        If dtModificationDate <> #1/1/1900# Then
            strWhere &= IIf(strWhere = "", "", " and ")
            strWhere &= " " & strTable & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If

        'ModifyById

        If gudModifyById.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ")
            strWhere &= " " & strTable & ".ModifyById = '" & gudModifyById.Replace("'", "''") & "'"
        End If

        'AccountId 
        If gudAccountId.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ")
            strWhere &= " " & strTable & ".AccountId = '" & gudAccountId.Replace("'", "''") & "'"
        End If

        'strStatus
        If strStatus.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ")
            strWhere &= " " & strTable & ".StatusId in (Select StatusId from tblStatus where Name like '%" & strStatus.Replace("'", "''") & "%')"
        End If

        'strAccount
        If strAccount.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ")
            strWhere &= " " & strTable & ".AccountId in (Select AccountId from tblAccount where Name like '%" & strAccount.Replace("'", "''") & "%')"
        End If

        If bWithOutDelete Then
            strWhere &= IIf(strWhere = "", "", " and ")
            strWhere &= " " & strTable & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If

        ' The same where-prefix logic as above: with no conditions the SQL has no WHERE clause at
        ' all.
        strSQL &= IIf(strWhere = "", "", " where") & strWhere
        strSQL &= " ORDER BY " & strTable & ".CreationDate  DESC"

        Return Search(strSQL)
    End Function

    ''' <summary>
    ''' Check typeid existed in the db
    ''' </summary>
    ''' <returns>Return True if typeid has existed</returns>
    Public Function IDCheck(ByVal nID As Integer, ByVal strAccountId As String) As Boolean
        ' Returns True when at least one row in the given account has this ID, ignoring rows that
        ' carry the fixed Guid status. It is scoped per account, so the same ID may be used in
        ' different accounts.
        Dim alItems As New ArrayList
        Dim sql As String
        sql = " Select * from " & objBaseRecordObject.GetTableName() & " where ID = " & nID.ToString & " and statusId <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'  and AccountId = '" & strAccountId.ToString.Replace("'", "''") & "'"

        ' Only the count of results matters here.
        alItems = Search(sql)
        If alItems.Count > 0 Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Get Max ID with given AccountId
    ''' </summary>
    ''' <returns>ID as interger</returns>
    Public Function IDCheck(ByVal strAccountId As String) As Integer
        Dim strSQL As String
        ' isnull turns the empty-set MAX into 0. For example, qualifying rows with IDs 3 and 7
        ' give 7, and an account with no qualifying rows gives 0.
        strSQL = " Select isnull(MAX(ID),0) AS ID  from " & objBaseRecordObject.GetTableName() & " where statusId <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'  and AccountId = '" & strAccountId.ToString.Replace("'", "''") & "'"
        Dim ds As DataSet = BaseTable.GetDataSet(strSQL)
        ' An aggregate with no GROUP BY always returns exactly one row, so Rows(0) is always
        ' present.
        Return CType(ds.Tables(0).Rows(0).Item("ID"), Integer)
    End Function
End Class
