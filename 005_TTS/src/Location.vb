' Maps rows of tblLocation to Location objects and queries them through the Locations class.
' Location holds one row's columns in plain properties, with 1/1/1900 dates, a zero ID and an
' empty name as unset defaults. It loads its Status, creator, modifier and Account objects from
' their id properties on first request. Locations builds SELECT text from optional filters, where
' each empty string, zero ID or 1/1/1900 date leaves that filter out, and returns either a
' DataTable or the result of Search. Locations can also check whether a numeric ID is taken within
' an account and find the highest ID in use there.
Imports System.Data.SqlClient
Public Class Location : Inherits BaseRecord
    Private m_gudLocationId As Guid
    Private m_intID As Integer = 0
    Private m_strName As String = ""
    Private m_gudStatusId As Guid
    ''' <summary>
    ''' #1/1/1900# stands for an unset date here and is the same value the Locations query methods
    ''' read as "no filter" for their date parameters.
    ''' </summary>
    Private m_dtStatusChangeDate As Date = #1/1/1900#
    Private m_dtCreationDate As Date = #1/1/1900#
    Private m_gudCreatedById As Guid
    Private m_dtModificationDate As Date = #1/1/1900#
    Private m_gudModifyById As Guid
    Private m_gudAccountId As Guid
    ''' <summary>
    ''' Cached related objects, filled on the first call to Status, CreatedBy, ModifyBy or Account.
    ''' Setting the matching Id property afterwards does not clear them, so the earlier object keeps
    ''' being returned.
    ''' </summary>
    Private m_objStatus As Status
    Private m_objCreatedBy As Employee
    Private m_objModifyBy As Employee
    Private m_objAccount As Account
    Sub New()
        Me.m_strTableName = "tblLocation"
        Me.m_strPrimaryFieldName = "LocationId"
    End Sub
    Public Property LocationId() As Guid
        Get
            Return Me.m_gudLocationId
        End Get
        Set(value As Guid)
            Me.m_gudLocationId = value
        End Set
    End Property
    Public Property ID() As Integer
        Get
            Return Me.m_intID
        End Get
        Set(value As Integer)
            Me.m_intID = value
        End Set
    End Property
    Public Property Name() As String
        Get
            Return Me.m_strName
        End Get
        Set(value As String)
            Me.m_strName = value
        End Set
    End Property
    Public Property StatusId() As Guid
        Get
            Return Me.m_gudStatusId
        End Get
        Set(value As Guid)
            Me.m_gudStatusId = value
        End Set
    End Property
    Public Property StatusChangeDate() As Date
        Get
            Return Me.m_dtStatusChangeDate
        End Get
        Set(value As Date)
            Me.m_dtStatusChangeDate = value
        End Set
    End Property
    Public Property CreationDate() As Date
        Get
            Return Me.m_dtCreationDate
        End Get
        Set(value As Date)
            Me.m_dtCreationDate = value
        End Set
    End Property
    Public Property CreatedById() As Guid
        Get
            Return Me.m_gudCreatedById
        End Get
        Set(value As Guid)
            Me.m_gudCreatedById = value
        End Set
    End Property
    Public Property ModificationDate() As Date
        Get
            Return Me.m_dtModificationDate
        End Get
        Set(value As Date)
            Me.m_dtModificationDate = value
        End Set
    End Property
    Public Property ModifyById() As Guid
        Get
            Return Me.m_gudModifyById
        End Get
        Set(value As Guid)
            Me.m_gudModifyById = value
        End Set
    End Property
    Public Property AccountId() As Guid
        Get
            Return Me.m_gudAccountId
        End Get
        Set(value As Guid)
            Me.m_gudAccountId = value
        End Set
    End Property
    ''' <summary>
    ''' Looks the status up by StatusId through Utilities.GetStatus and keeps the first row found.
    ''' When no row comes back the cache stays Nothing, so Nothing is returned and the lookup runs
    ''' again on the next call.
    ''' </summary>
    Function Status() As Status
        If Me.m_objStatus Is Nothing Then
            Dim objRows As New ArrayList
            objRows = Utilities.GetStatus(Me.m_gudStatusId.ToString, True, False, "")
            If objRows.Count > 0 Then
                Me.m_objStatus = CType(objRows(0), Status)
            End If
        End If
        Return Me.m_objStatus
    End Function
    ''' <summary>
    ''' Loads the creating Employee through Employees.GetById, passing CreatedById as a string, and
    ''' caches it. A Nothing result is not cached, so it is fetched again next time.
    ''' </summary>
    Function CreatedBy() As Employee
        If Me.m_objCreatedBy Is Nothing Then
            Dim objTable As New Employees
            Me.m_objCreatedBy = CType(objTable.GetById(Me.m_gudCreatedById.ToString), Employee)
        End If
        Return Me.m_objCreatedBy
    End Function
    ''' <summary>
    ''' Same lazy pattern as CreatedBy, keyed by ModifyById and cached in m_objModifyBy.
    ''' </summary>
    Function ModifyBy() As Employee
        If Me.m_objModifyBy Is Nothing Then
            Dim objTable As New Employees
            Me.m_objModifyBy = CType(objTable.GetById(Me.m_gudModifyById.ToString), Employee)
        End If
        Return Me.m_objModifyBy
    End Function
    ''' <summary>
    ''' Same lazy pattern, resolving AccountId through Accounts.GetById and caching the result in
    ''' m_objAccount.
    ''' </summary>
    Function Account() As Account
        If Me.m_objAccount Is Nothing Then
            Dim objTable As New Accounts
            Me.m_objAccount = CType(objTable.GetById(Me.m_gudAccountId.ToString), Account)
        End If
        Return Me.m_objAccount
    End Function
    ''' <summary>
    ''' Assigns a primary key value to LocationId, the column named as primary field in the
    ''' constructor.
    ''' </summary>
    Public Overrides Sub SetId(ByVal PKId As Guid)
        Me.LocationId = PKId
    End Sub
    ''' <summary>
    ''' Returns a new Location. Only when bClone is True does Clone copy this record's values into
    ''' it; otherwise the result carries just the field defaults.
    ''' </summary>
    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
        Dim objLocation As New TTS.Location
        If bClone Then
            Me.Clone(objLocation)
        End If
        Copy = objLocation
    End Function
    ''' <summary>
    ''' Names the collection class, matching the Locations class declared below.
    ''' </summary>
    Public Overrides Function GetTableLevelClassName() As String
        Return "Locations"
    End Function
End Class
''' <summary>
''' Query side for tblLocation. The constructor hands BaseTable a fresh Location, and every query
''' here reads the table name through objBaseRecordObject.
''' </summary>
Public Class Locations : Inherits BaseTable : Implements iExecutionPermitted

    Public Sub New()
        MyBase.New(New Location)
    End Sub
    ''' <summary>
    ''' Doubles each single quote so a value stays inside its quoted SQL literal, e.g. O'Hare
    ''' becomes O''Hare. Nothing is returned unchanged.
    ''' </summary>
    Private Shared Function EscapeSql(ByVal strValue As String) As String
        If strValue Is Nothing Then
            Return strValue
        End If
        Return strValue.Replace("'", "''")
    End Function
    ''' <summary>
    ''' Builds one SELECT from the filters and returns the first table of the resulting DataSet,
    ''' newest CreationDate first. String filters must be empty rather than Nothing, since each is
    ''' tested with .Length. When strfield is given, its listed columns replace *, and strJoin
    ''' clauses are appended after FROM and before WHERE.
    ''' </summary>
    Public Overloads Function GetLocationDataTable(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudLocationId As String = "", Optional ByVal intID As Integer = 0, Optional ByVal strName As String = "", Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As Date = #1/1/1900#, Optional ByVal dtCreationDate As Date = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As Date = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "", Optional ByVal strfield() As String = Nothing, Optional ByVal strJoin() As String = Nothing) As DataTable
        Dim strsSql As String = " SELECT "
        Dim strBaseTable As String = Me.objBaseRecordObject.GetTableName
        Dim strWhereCondition As String = ""
        If strfield Is Nothing Then
            strsSql = strsSql & " * FROM " & Me.objBaseRecordObject.GetTableName
        Else
            Dim i As Integer = 0
            Dim strFieldItem As String
            ' Joins the columns with ", " and adds FROM after the last one, e.g.
            ' {"tblLocation.Name", "tblAccount.Name"} gives " SELECT tblLocation.Name,
            ' tblAccount.Name FROM tblLocation".
            For Each strFieldItem In strfield
                If i = strfield.Count - 1 Then
                    strsSql = strsSql & strFieldItem & " FROM " & Me.objBaseRecordObject.GetTableName
                Else
                    strsSql = strsSql & strFieldItem & ", "
                End If
                i = i + 1
            Next
        End If
        If strJoin IsNot Nothing Then
            Dim strJoinQ As String
            For Each strJoinQ In strJoin
                ' Each join text is added after a single space exactly as given, so it must carry
                ' its own JOIN keyword and ON condition.
                strsSql = strsSql & " " & strJoinQ
            Next
        End If
        If gudLocationId.Length > 0 Then
            ' Each filter column is prefixed with the base table name so it stays unambiguous when
            ' strJoin brings in other tables. Each condition also starts with a space, because the
            ' " where" added later has none after it.
            strWhereCondition = strWhereCondition & IIf(strWhereCondition = "", "", " and ") & " " & strBaseTable & ".LocationId = '" & EscapeSql(gudLocationId) & "'"
        End If
        ' Only positive IDs filter; 0 or below leaves ID unconstrained.
        If intID > 0 Then
            strWhereCondition = strWhereCondition & IIf(strWhereCondition = "", "", " and ") & " " & strBaseTable & ".ID = " & intID & ""
        End If
        If strName.Length > 0 Then
            ' Name is a contains match, e.g. strName "North" matches both "North Gate" and
            ' "Northside".
            strWhereCondition = strWhereCondition & IIf(strWhereCondition = "", "", " and ") & " " & strBaseTable & ".Name like '%" & EscapeSql(strName) & "%'"
        End If
        If gudStatusId.Length > 0 Then
            strWhereCondition = strWhereCondition & IIf(strWhereCondition = "", "", " and ") & " " & strBaseTable & ".StatusId = '" & EscapeSql(gudStatusId) & "'"
        End If
        ' Dates filter by equality with the value Utilities.SqlDate produces. 1/1/1900 itself
        ' cannot be searched for, because that value means no filter.
        If dtStatusChangeDate <> #1/1/1900# Then
            strWhereCondition = strWhereCondition & IIf(strWhereCondition = "", "", " and ") & " " & strBaseTable & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If
        If dtCreationDate <> #1/1/1900# Then
            strWhereCondition = strWhereCondition & IIf(strWhereCondition = "", "", " and ") & " " & strBaseTable & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If
        If gudCreatedById.Length > 0 Then
            strWhereCondition = strWhereCondition & IIf(strWhereCondition = "", "", " and ") & " " & strBaseTable & ".CreatedById = '" & EscapeSql(gudCreatedById) & "'"
        End If
        If dtModificationDate <> #1/1/1900# Then
            strWhereCondition = strWhereCondition & IIf(strWhereCondition = "", "", " and ") & " " & strBaseTable & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If
        If gudModifyById.Length > 0 Then
            strWhereCondition = strWhereCondition & IIf(strWhereCondition = "", "", " and ") & " " & strBaseTable & ".ModifyById = '" & EscapeSql(gudModifyById) & "'"
        End If
        If gudAccountId.Length > 0 Then
            strWhereCondition = strWhereCondition & IIf(strWhereCondition = "", "", " and ") & " " & strBaseTable & ".AccountId = '" & EscapeSql(gudAccountId) & "'"
        End If
        If strStatus.Length > 0 Then
            ' strStatus and strAccount match by name through subqueries on tblStatus and
            ' tblAccount, so every status or account whose name contains the text can match.
            strWhereCondition = strWhereCondition & IIf(strWhereCondition = "", "", " and ") & " " & strBaseTable & ".StatusId in (Select StatusId from tblStatus where Name like '%" & EscapeSql(strStatus) & "%')"
        End If
        If strAccount.Length > 0 Then
            strWhereCondition = strWhereCondition & IIf(strWhereCondition = "", "", " and ") & " " & strBaseTable & ".AccountId in (Select AccountId from tblAccount where Name like '%" & EscapeSql(strAccount) & "%')"
        End If
        ' With bWithOutDelete True, the default, rows carrying the fixed StatusId literal are left
        ' out. This condition always comes last, joined to any earlier ones with " and ".
        If bWithOutDelete Then
            strWhereCondition = strWhereCondition & IIf(strWhereCondition = "", "", " and ")
            strWhereCondition = strWhereCondition & " " & strBaseTable & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If

        ' With only strName "North" and the default bWithOutDelete, the text becomes " SELECT *
        ' FROM tblLocation where tblLocation.Name like '%North%' and  tblLocation.StatusId  <>
        ' '…'". With no filters and bWithOutDelete False, no WHERE is added at all.
        strsSql = strsSql & IIf(strWhereCondition = "", "", " where") & strWhereCondition
        strsSql = strsSql & " ORDER BY " & strBaseTable & ".CreationDate  DESC"
        Dim objDataSet As DataSet = GetDataSet(strsSql)
        GetLocationDataTable = objDataSet.Tables(0)
    End Function
    ''' <summary>
    ''' Applies the same filters and ordering as GetLocationDataTable, but always selects every
    ''' column of the base table with no joins. It passes the SQL to Search and returns its
    ''' ArrayList.
    ''' </summary>
    Public Overloads Function GetLocations(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudLocationId As String = "", Optional ByVal intID As Integer = 0, Optional ByVal strName As String = "", Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As Date = #1/1/1900#, Optional ByVal dtCreationDate As Date = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As Date = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "") As ArrayList
        Dim strsSql As String = " SELECT * FROM " & Me.objBaseRecordObject.GetTableName
        Dim strBaseTable As String = Me.objBaseRecordObject.GetTableName
        Dim strWhereCondition As String = ""
        If gudLocationId.Length > 0 Then
            strWhereCondition = strWhereCondition & IIf(strWhereCondition = "", "", " and ") & " " & strBaseTable & ".LocationId = '" & EscapeSql(gudLocationId) & "'"
        End If
        If intID > 0 Then
            strWhereCondition = strWhereCondition & IIf(strWhereCondition = "", "", " and ") & " " & strBaseTable & ".ID = " & intID & ""
        End If
        If strName.Length > 0 Then
            strWhereCondition = strWhereCondition & IIf(strWhereCondition = "", "", " and ") & " " & strBaseTable & ".Name like '%" & EscapeSql(strName) & "%'"
        End If
        If gudStatusId.Length > 0 Then
            strWhereCondition = strWhereCondition & IIf(strWhereCondition = "", "", " and ") & " " & strBaseTable & ".StatusId = '" & EscapeSql(gudStatusId) & "'"
        End If
        If dtStatusChangeDate <> #1/1/1900# Then
            strWhereCondition = strWhereCondition & IIf(strWhereCondition = "", "", " and ") & " " & strBaseTable & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If
        If dtCreationDate <> #1/1/1900# Then
            strWhereCondition = strWhereCondition & IIf(strWhereCondition = "", "", " and ") & " " & strBaseTable & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If
        If gudCreatedById.Length > 0 Then
            strWhereCondition = strWhereCondition & IIf(strWhereCondition = "", "", " and ") & " " & strBaseTable & ".CreatedById = '" & EscapeSql(gudCreatedById) & "'"
        End If
        If dtModificationDate <> #1/1/1900# Then
            strWhereCondition = strWhereCondition & IIf(strWhereCondition = "", "", " and ") & " " & strBaseTable & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If
        If gudModifyById.Length > 0 Then
            strWhereCondition = strWhereCondition & IIf(strWhereCondition = "", "", " and ") & " " & strBaseTable & ".ModifyById = '" & EscapeSql(gudModifyById) & "'"
        End If
        If gudAccountId.Length > 0 Then
            strWhereCondition = strWhereCondition & IIf(strWhereCondition = "", "", " and ") & " " & strBaseTable & ".AccountId = '" & EscapeSql(gudAccountId) & "'"
        End If
        If strStatus.Length > 0 Then
            strWhereCondition = strWhereCondition & IIf(strWhereCondition = "", "", " and ") & " " & strBaseTable & ".StatusId in (Select StatusId from tblStatus where Name like '%" & EscapeSql(strStatus) & "%')"
        End If
        If strAccount.Length > 0 Then
            strWhereCondition = strWhereCondition & IIf(strWhereCondition = "", "", " and ") & " " & strBaseTable & ".AccountId in (Select AccountId from tblAccount where Name like '%" & EscapeSql(strAccount) & "%')"
        End If
        If bWithOutDelete Then
            strWhereCondition = strWhereCondition & IIf(strWhereCondition = "", "", " and ")
            strWhereCondition = strWhereCondition & " " & strBaseTable & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If

        strsSql = strsSql & IIf(strWhereCondition = "", "", " where") & strWhereCondition
        strsSql = strsSql & " ORDER BY " & strBaseTable & ".CreationDate  DESC"
        GetLocations = Me.Search(strsSql)
    End Function
    ''' <summary>
    ''' True when the account already has a row with this ID outside the fixed excluded StatusId.
    ''' Rows with that StatusId do not count, so their IDs are reported as not taken.
    ''' </summary>
    Public Function IDCheck(ByVal nID As Integer, ByVal strAccountId As String) As Boolean
        Dim objRows As New ArrayList
        Dim sSql As String = " Select * from " & Me.objBaseRecordObject.GetTableName & " where ID = " & nID.ToString & " and statusId <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'  and AccountId = '" & EscapeSql(strAccountId.ToString) & "'"
        objRows = Search(sSql)
        If objRows.Count > 0 Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Returns the highest ID among the account's rows outside the excluded StatusId, or 0 when
    ''' there are none, e.g. IDs 3 and 7 give 7. An aggregate without GROUP BY always yields one
    ''' row, so Rows(0) exists even for an account with no rows.
    ''' </summary>
    Public Function IDCheck(ByVal strAccountId As String) As Integer
        Dim sSql As String = " Select isnull(MAX(ID),0) AS ID  from " & Me.objBaseRecordObject.GetTableName & " where statusId <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'  and AccountId = '" & EscapeSql(strAccountId.ToString) & "'"
        Dim objDataSet As DataSet = GetDataSet(sSql)
        Return CType(objDataSet.Tables(0).Rows(0)("ID"), Integer)
    End Function
End Class
