' Maps two tables onto BaseRecord subclasses and gives the link table a query class.
' EmailNotification and EmailNotificationAccount each set their table and primary-key column names
' in the constructor. Their overrides of SetId, Copy and GetTableLevelClassName let shared base
' code assign keys, duplicate records and find the matching table-level class by name. A link row
' joins one notification to one account by their Guid ids and loads either side on demand through
' that side's table class. EmailNotificationAccounts builds SQL filters from optional ids and
' reports whether a given notification is already linked to a given account.
Option Explicit On

Public Class EmailNotification
  Inherits BaseRecord

  Private m_gudEmailNotificationId As Guid
  Private m_strName As String = ""

  Public Sub New()
    MyBase.New()

    ' The backing table and key column are held in base-class fields for the shared record code to
    ' read.
    m_strTableName = "tblEmailNotification"
    m_strPrimaryFieldName = "EmailNotificationId"

  End Sub

  Public Property EmailNotificationId() As Guid
    Get
      Return m_gudEmailNotificationId
    End Get
    Set(ByVal Value As Guid)
      m_gudEmailNotificationId = Value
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

  Public Overrides Sub SetId(ByVal PKId As Guid)
    ' Base code hands over a new primary key through this override, and it lands in
    ' EmailNotificationId.
    EmailNotificationId = PKId
  End Sub

  Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object

    ' A fresh EmailNotification is always returned; only with bClone is it passed to Clone,
    ' otherwise it keeps its default values.
    Copy = New EmailNotification

    If bClone Then Clone(Copy)

  End Function

  Public Overrides Function GetTableLevelClassName() As String
    ' This names the collection class for this record; elibEmail.Process creates an instance by
    ' this name through reflection, so it must match a class in the assembly.
    GetTableLevelClassName = "EmailNotifications"
  End Function
End Class


Public Class EmailNotificationAccount
  Inherits BaseRecord
  Implements iDeletable

  Private m_gudEmailNotificationAccountId As Guid
  Private m_gudEmailNotificationId As Guid
  Private m_gudAccountId As Guid
  ''' <summary>
  ''' These cache the related records and are filled on first access by EmailNotification() and
  ''' Account().
  ''' </summary>
  Private m_objEmailNotification As EmailNotification
  Private m_objAccount As Account

  Public Sub New()
    MyBase.New()

    ' EmailNotificationAccounts reads these names back through GetTableName and
    ' GetPrimaryFieldName when it builds its SQL.
    m_strTableName = "tblEmailNotificationAccount"
    m_strPrimaryFieldName = "EmailNotificationAccountId"
  End Sub

  Public Property EmailNotificationAccountId() As Guid
    Get
      Return m_gudEmailNotificationAccountId
    End Get
    Set(ByVal Value As Guid)
      m_gudEmailNotificationAccountId = Value
    End Set
  End Property

  Public Property EmailNotificationId() As Guid
    Get
      Return m_gudEmailNotificationId
    End Get
    Set(ByVal Value As Guid)
      m_gudEmailNotificationId = Value
    End Set
  End Property

  Public Property AccountId() As Guid
    Get
      Return m_gudAccountId
    End Get
    Set(ByVal Value As Guid)
      m_gudAccountId = Value
    End Set
  End Property

  Public Function EmailNotification() As EmailNotification
    Dim objEmailNotifications As EmailNotifications

    ' The record is loaded only once; after the first call the cached object is returned even if
    ' EmailNotificationId changes later.
    If m_objEmailNotification Is Nothing Then
      objEmailNotifications = New EmailNotifications
      ' GetById takes the key as text, and its Object result is cast to the record type.
      m_objEmailNotification = CType(objEmailNotifications.GetById(m_gudEmailNotificationId.ToString), EmailNotification)
    End If

    Return m_objEmailNotification
  End Function

  Public Function Account() As Account
    Dim objAccounts As Accounts

    If m_objAccount Is Nothing Then
      objAccounts = New Accounts
      m_objAccount = CType(objAccounts.GetById(m_gudAccountId.ToString), Account)
    End If

    Return m_objAccount
  End Function

  Public Overrides Sub SetId(ByVal PKId As Guid)
    EmailNotificationAccountId = PKId
  End Sub

  Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object

    Copy = New EmailNotificationAccount

    If bClone Then Clone(Copy)

  End Function

  Public Overrides Function GetTableLevelClassName() As String
    GetTableLevelClassName = "EmailNotificationAccounts"
  End Function
End Class

Public Class EmailNotificationAccounts
  Inherits BaseTable

  Public Sub New()
    ' The prototype record given to the base table becomes objBaseRecordObject, which supplies the
    ' table and key names used below.
    MyBase.New(New EmailNotificationAccount)
  End Sub

  Public Function IsEmailNotificationSend(ByVal gudEmailNotificationId As String, ByVal gudAccountId As String) As Boolean
    ' The result is True when at least one link row matches both ids, because the query filters on
    ' both columns and any returned row counts.
    IsEmailNotificationSend = False
    Dim arlEmailAddresses As New ArrayList


    arlEmailAddresses = GetEmailNotificationAccounts(True, "", gudEmailNotificationId, gudAccountId)
    If arlEmailAddresses.Count > 0 Then
      IsEmailNotificationSend = True
    End If

  End Function

  Public Function GetEmailNotificationAccountDataTable(Optional ByVal bWithOutDelete As Boolean = True, _
       Optional ByVal gudEmailNotificationAccountId As String = "", Optional ByVal gudEmailNotificationId As String = "", _
       Optional ByVal gudAccountId As String = "", Optional ByVal strfield() As String = Nothing, _
       Optional ByVal strJoin() As String = Nothing) As DataTable
    Dim strSQL As String
    Dim strWhere As String = ""
    Dim ds As DataSet
    Dim objDataTable As DataTable
    Dim strTable As String
    Dim strF, strJ As String
    Dim intCount As Integer

    strSQL = " SELECT "
    strTable = objBaseRecordObject.GetTableName

    If strfield Is Nothing Then
      strSQL = strSQL & " * FROM " & objBaseRecordObject.GetTableName
    Else
      ' The column list is joined with ", " and FROM follows the last item, e.g. {"A","B"} gives "
      ' SELECT A, B FROM tblEmailNotificationAccount".
      intCount = 0
      For Each strF In strfield
        If intCount = strfield.Count - 1 Then
          strSQL = strSQL & strF & " FROM " & objBaseRecordObject.GetTableName
        Else
          strSQL = strSQL & strF & ", "
        End If
        intCount = intCount + 1
      Next
    End If

    ' Each join clause is appended verbatim after FROM and before any WHERE, so callers pass
    ' complete join text.
    If Not strJoin Is Nothing Then
      For Each strJ In strJoin
        strSQL = strSQL & " " & strJ
      Next
    End If


    ' Each non-empty id adds one equality test joined with "and", and single quotes are doubled so
    ' the value stays inside its literal.
    If gudEmailNotificationAccountId.Length > 0 Then
      strWhere += IIf(strWhere = "", "", " and ") + _
      " " & strTable & ".EmailNotificationAccountId = '" & Replace(gudEmailNotificationAccountId, "'", "''") & "'"
    End If

    If gudEmailNotificationId.Length > 0 Then
      strWhere += IIf(strWhere = "", "", " and ") + _
      " " & strTable & ".EmailNotificationId = '" & Replace(gudEmailNotificationId, "'", "''") & "'"
    End If

    If gudAccountId.Length > 0 Then
      strWhere += IIf(strWhere = "", "", " and ") + " " & strTable & ".AccountId = '" & Replace(gudAccountId, "'", "''") & "'"
    End If

    ' With only gudAccountId "A1", this gives "... where tblEmailNotificationAccount.AccountId =
    ' 'A1'"; with every filter empty, no WHERE is added and all rows return.
    strSQL += IIf(strWhere = "", "", " where") + strWhere
    ds = GetDataSet(strSQL)
    ' Only the first table of the returned DataSet is handed back.
    objDataTable = ds.Tables(0)

    GetEmailNotificationAccountDataTable = objDataTable

  End Function

  Public Function GetEmailNotificationAccounts(Optional ByVal bWithOutDelete As Boolean = True, _
  Optional ByVal gudEmailNotificationAccountId As String = "", Optional ByVal gudEmailNotificationId As String = "", _
  Optional ByVal gudAccountId As String = "") As ArrayList

    Dim strSQL As String
    Dim strTable As String
    Dim strWhere As String = ""
    ' The filter rules match the DataTable version, but every column is selected and the SQL goes
    ' to Search, whose list is returned.
    strSQL = " SELECT * FROM " & objBaseRecordObject.GetTableName
    strTable = objBaseRecordObject.GetTableName

    If gudEmailNotificationAccountId.Length > 0 Then
      strWhere += IIf(strWhere = "", "", " and ") + _
      " " & strTable & ".EmailNotificationAccountId = '" & Replace(gudEmailNotificationAccountId, "'", "''") & "'"
    End If

    If gudEmailNotificationId.Length > 0 Then
      strWhere += IIf(strWhere = "", "", " and ") + _
      " " & strTable & ".EmailNotificationId = '" & Replace(gudEmailNotificationId, "'", "''") & "'"
    End If

    If gudAccountId.Length > 0 Then
      strWhere += IIf(strWhere = "", "", " and ") + " " & strTable & ".AccountId = '" & Replace(gudAccountId, "'", "''") & "'"
    End If

    strSQL += IIf(strWhere = "", "", " where") + strWhere
    Return Search(strSQL)

  End Function

  Public Function DeleteEmailNotificationAccount(ByVal intEmailNotificationAccountId As String) As Boolean
    Dim strSQL As String

    ' Rows are deleted by the primary-key column named in the prototype record, and the result is
    ' whatever ExecuteSQL reports.
    strSQL = " Delete from " & objBaseRecordObject.GetTableName & " where " & objBaseRecordObject.GetPrimaryFieldName _
    & " = '" & Replace(intEmailNotificationAccountId, "'", "''") & "'"

    DeleteEmailNotificationAccount = ExecuteSQL(strSQL)

  End Function
End Class
