''' <summary>
''' Maps one row of tblOutgoingMessage onto typed properties and builds SQL over that table.
''' OutgoingMessage holds the row's ids, send time and parameter text. It loads its related
''' template, recipient type and account on demand through their own table classes and caches each
''' one after the first lookup. OutgoingMessages takes table and key names from objBaseRecordObject
''' and builds SELECT and DELETE statements from them. Its two query methods share one set of
''' filters, where each non-empty argument adds an AND-joined condition, and they differ in
''' returning a DataTable or the inherited Search result.
''' </summary>
Public Class OutgoingMessage
    Inherits BaseRecord

    Private m_gudOutgoingMessageId As Guid
    Private m_gudEmailTemplateId As Guid
    Private m_gudRecipientId As Guid
    Private m_gudRecipientTypeId As Guid
    ''' <summary>
    ''' This default equals the value the query methods treat as "no send-time filter", so an
    ''' untouched SendTime passed back as dtSendTime adds no condition.
    ''' </summary>
    Private m_dtSendTime As DateTime = #12/30/1899#
    ''' <summary>
    ''' Starts as an empty string rather than Nothing, so an untouched value passed as
    ''' strParameterString survives the query methods' Length check.
    ''' </summary>
    Private m_strParameterString As String = ""
    Private m_gudAccountId As Guid

    ''' <summary>
    ''' The table and primary-key names set here are what OutgoingMessages reads through
    ''' objBaseRecordObject when it builds every statement.
    ''' </summary>
    Sub New()
        MyBase.New()
        m_strTableName = "tblOutgoingMessage"
        m_strPrimaryFieldName = "OutgoingMessageId"
    End Sub

    Public Property OutgoingMessageId() As Guid
        Get
            Return m_gudOutgoingMessageId
        End Get
        Set(ByVal value As Guid)
            m_gudOutgoingMessageId = value
        End Set
    End Property

    Public Property EmailTemplateId() As Guid
        Get
            Return m_gudEmailTemplateId
        End Get
        Set(ByVal value As Guid)
            m_gudEmailTemplateId = value
        End Set
    End Property

    Public Property RecipientId() As Guid
        Get
            Return m_gudRecipientId
        End Get
        Set(ByVal value As Guid)
            m_gudRecipientId = value
        End Set
    End Property

    Public Property RecipientTypeId() As Guid
        Get
            Return m_gudRecipientTypeId
        End Get
        Set(ByVal value As Guid)
            m_gudRecipientTypeId = value
        End Set
    End Property

    Public Property SendTime() As DateTime
        Get
            Return m_dtSendTime
        End Get
        Set(ByVal value As DateTime)
            m_dtSendTime = value
        End Set
    End Property

    Public Property ParameterString() As String
        Get
            Return m_strParameterString
        End Get
        Set(ByVal value As String)
            m_strParameterString = value
        End Set
    End Property

    Public Property AccountId() As Guid
        Get
            Return m_gudAccountId
        End Get
        Set(ByVal value As Guid)
            m_gudAccountId = value
        End Set
    End Property

    'I have added EmailTemplate
    Dim m_objEmailTemplate As EmailNotificationTemplate
    ''' <summary>
    ''' The first call builds an EmailNotificationTemplates table, looks the template up by the id's
    ''' string form and keeps the result in m_objEmailTemplate. Later calls return the kept object
    ''' without querying. If the lookup gave Nothing, the next call queries again. The kept object
    ''' is not dropped when EmailTemplateId changes, so setting a new id after the first call still
    ''' returns the earlier template.
    ''' </summary>
    Public Function EmailTemplate() As EmailNotificationTemplate
        If m_objEmailTemplate Is Nothing Then
            Dim tblEmailTemplates As New EmailNotificationTemplates
            m_objEmailTemplate = tblEmailTemplates.GetById(m_gudEmailTemplateId.ToString)
        End If

        Return m_objEmailTemplate
    End Function

    'I have added RecipientType
    Dim m_objRecipientType As RecipientType
    ''' <summary>
    ''' Same on-demand pattern as EmailTemplate, keyed by RecipientTypeId. A recipient type already
    ''' loaded stays cached even if RecipientTypeId is later reassigned.
    ''' </summary>
    Public Function RecipientType() As RecipientType
        If m_objRecipientType Is Nothing Then
            Dim tblRecipientTypes As New RecipientTypes
            m_objRecipientType = tblRecipientTypes.GetById(m_gudRecipientTypeId.ToString)
        End If

        Return m_objRecipientType
    End Function

    'I have added Account
    Dim m_objAccount As Account
    ''' <summary>
    ''' Same on-demand pattern, keyed by AccountId through an Accounts table. A result of Nothing is
    ''' not cached, so each call repeats the lookup until one succeeds.
    ''' </summary>
    Public Function Account() As Account
        If m_objAccount Is Nothing Then
            Dim tblAccounts As New Accounts
            m_objAccount = tblAccounts.GetById(m_gudAccountId.ToString)
        End If

        Return m_objAccount
    End Function

    ''' <summary>
    ''' Lets code that works through BaseRecord assign a Guid key without knowing this class's key
    ''' property.
    ''' </summary>
    Public Overrides Sub SetId(PKId As Guid)
        OutgoingMessageId = PKId
    End Sub

    ''' <summary>
    ''' Gives back a fresh OutgoingMessage. Only when bClone is True is it handed to the inherited
    ''' Clone to be filled from this one. Its cached related objects start as Nothing either way.
    ''' </summary>
    Public Overrides Function Copy(Optional bClone As Boolean = False) As Object
        Dim objNewOutgoingMessage As New OutgoingMessage
        If bClone Then Clone(objNewOutgoingMessage)
        Return objNewOutgoingMessage
    End Function

    Public Overrides Function GetTableLevelClassName() As String
        Return "OutgoingMessages"
    End Function

End Class

''' <summary>
''' Every statement here takes its table and key names from objBaseRecordObject. The base is
''' constructed with an empty OutgoingMessage, which sets tblOutgoingMessage and OutgoingMessageId.
''' </summary>
Public Class OutgoingMessages
    Inherits BaseTable

    Public Sub New()
        MyBase.New(New OutgoingMessage)

    End Sub

    ''' <summary>
    ''' Builds a select list from strfield, or * when it is Nothing, and appends the strJoin
    ''' fragments after the FROM table. It then adds the filters and returns the first table of
    ''' GetDataSet. Id arguments match exactly, strParameterString matches as a substring, and the
    ''' four name arguments match through subqueries on the related tables' Name columns. Empty
    ''' strings, and the #12/30/1899# date, mean "no filter".
    ''' </summary>
    Public Function GetOutgoingMessageDataTable( _
                Optional ByVal gudOutgoingMessageId As String = "", _
                Optional ByVal gudEmailTemplateId As String = "", _
                Optional ByVal gudRecipientId As String = "", _
                Optional ByVal gudRecipientTypeId As String = "", _
                Optional ByVal dtSendTime As DateTime = #12/30/1899#, _
                Optional ByVal strParameterString As String = "", _
                Optional ByVal gudAccountId As String = "", _
                Optional ByVal strEmailTemplate As String = "", _
                Optional ByVal strRecipient As String = "", _
                Optional ByVal strRecipientType As String = "", _
                Optional ByVal strAccount As String = "", _
Optional ByVal strfield() As String = Nothing, Optional ByVal strJoin() As String = Nothing) As DataTable

        'the caller class for this function should create a new empty object
        'as target
        Dim strSQL As String = " SELECT "
        Dim strTableName As String = objBaseRecordObject.GetTableName
        Dim strWhereClause As String = ""
        Dim Idx As Integer
        If strfield Is Nothing Then
            strSQL = strSQL & " * FROM " & objBaseRecordObject.GetTableName
        Else
            Idx = 0
            ' Idx marks the position, so only the last field is followed by the FROM clause and
            ' every other field by a comma. For example, {"OutgoingMessageId", "SendTime"} gives "
            ' SELECT OutgoingMessageId, SendTime FROM tblOutgoingMessage".
            For Each field As String In strfield

                If Idx = strfield.Count - 1 Then
                    strSQL = strSQL & field & " FROM " & objBaseRecordObject.GetTableName
                Else
                    strSQL = strSQL & field & ", "

                End If
                Idx = Idx + 1
            Next

        End If
        Dim NewField As String
        ' Fragments go in order, each after one space, between the FROM table and any where
        ' clause, so each must be a complete join clause. Filter conditions are qualified with
        ' strTableName, which keeps same-named columns from joined tables unambiguous.
        If Not strJoin Is Nothing Then
            For Each NewField In strJoin

                strSQL = strSQL & " " & NewField
            Next
        End If


        ' Every filter follows the same steps: IIf adds " and " only when a condition already
        ' exists, and each condition begins with its own space. With only gudRecipientId="x" and
        ' strAccount="North" set, the clause becomes " tblOutgoingMessage.RecipientId = 'x' and
        ' tblOutgoingMessage.AccountId in (...)".
        If gudOutgoingMessageId.Length > 0 Then
            strWhereClause &= IIf(strWhereClause = "", "", " and ")
            ' Doubling single quotes keeps the value inside its quoted literal, so "it's" is sent
            ' as 'it''s'.
            strWhereClause = strWhereClause & " " & strTableName & ".OutgoingMessageId = '" & Replace(gudOutgoingMessageId, "'", "''") & "'"
        End If

        If gudEmailTemplateId.Length > 0 Then
            strWhereClause &= IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause & " " & strTableName & ".EmailTemplateId = '" & Replace(gudEmailTemplateId, "'", "''") & "'"
        End If

        If gudRecipientId.Length > 0 Then
            strWhereClause &= IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause & " " & strTableName & ".RecipientId = '" & Replace(gudRecipientId, "'", "''") & "'"
        End If

        If gudRecipientTypeId.Length > 0 Then
            strWhereClause &= IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause & " " & strTableName & ".RecipientTypeId = '" & Replace(gudRecipientTypeId, "'", "''") & "'"
        End If

        ' The default date is the "unset" marker. Any other date is formatted by Utilities.SqlDate
        ' and compared by equality, not as a range.
        If dtSendTime <> #12/30/1899# Then
            strWhereClause &= IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause & " " & strTableName & ".SendTime = '" & Utilities.SqlDate(dtSendTime) & "'"
        End If

        If strParameterString.Length > 0 Then
            strWhereClause &= IIf(strWhereClause = "", "", " and ")
            ' Wrapping the value in % makes this a contains match, so "abc" also selects rows
            ' whose ParameterString is "xabcx".
            strWhereClause = strWhereClause & " " & strTableName & ".ParameterString like '%" & Replace(strParameterString, "'", "''") & "%'"
        End If

        If gudAccountId.Length > 0 Then
            strWhereClause &= IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause & " " & strTableName & ".AccountId = '" & Replace(gudAccountId, "'", "''") & "'"
        End If

        If strEmailTemplate.Length > 0 Then
            strWhereClause &= IIf(strWhereClause = "", "", " and ")
            ' This matches messages whose template name contains the text. It is ANDed with
            ' gudEmailTemplateId, so when both are given a row must meet both.
            strWhereClause = strWhereClause & " " & strTableName & ".EmailTemplateId in (Select EmailTemplateId from tblEmailTemplate where Name like '%" & Replace(strEmailTemplate, "'", "''") & "%')"
        End If

        If strRecipient.Length > 0 Then
            strWhereClause &= IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause & " " & strTableName & ".RecipientId in (Select RecipientId from tblRecipient where Name like '%" & Replace(strRecipient, "'", "''") & "%')"
        End If

        If strRecipientType.Length > 0 Then
            strWhereClause &= IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause & " " & strTableName & ".RecipientTypeId in (Select RecipientTypeId from tblRecipientType where Name like '%" & Replace(strRecipientType, "'", "''") & "%')"
        End If

        If strAccount.Length > 0 Then
            strWhereClause &= IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause & " " & strTableName & ".AccountId in (Select AccountId from tblAccount where Name like '%" & Replace(strAccount, "'", "''") & "%')"
        End If

        ' " where" has no trailing space because the first condition supplies one. With no filters
        ' set, no where clause is added and all rows, or all joined rows, come back.
        strSQL = strSQL & IIf(strWhereClause = "", "", " where") & strWhereClause
        GetOutgoingMessageDataTable = GetDataSet(strSQL).Tables(0)
    End Function

    ''' <summary>
    ''' Applies the same filters as GetOutgoingMessageDataTable, always with SELECT * and with no
    ''' field list or joins. A filter changed in one method must be changed in the other to keep
    ''' them alike.
    ''' </summary>
    Public Function GetOutgoingMessages( _
                Optional ByVal gudOutgoingMessageId As String = "", _
                Optional ByVal gudEmailTemplateId As String = "", _
                Optional ByVal gudRecipientId As String = "", _
                Optional ByVal gudRecipientTypeId As String = "", _
                Optional ByVal dtSendTime As DateTime = #12/30/1899#, _
                Optional ByVal strParameterString As String = "", _
                Optional ByVal gudAccountId As String = "", _
                Optional ByVal strEmailTemplate As String = "", _
                Optional ByVal strRecipient As String = "", _
                Optional ByVal strRecipientType As String = "", _
                Optional ByVal strAccount As String = "") As ArrayList

        'the caller class for this function should create a new empty object
        'as target
        Dim strSQL As String = " SELECT * FROM " & objBaseRecordObject.GetTableName
        Dim strTableName As String = objBaseRecordObject.GetTableName
        Dim strWhereClause As String = ""

        If gudOutgoingMessageId.Length > 0 Then
            strWhereClause &= IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause & " " & strTableName & ".OutgoingMessageId = '" & Replace(gudOutgoingMessageId, "'", "''") & "'"
        End If

        If gudEmailTemplateId.Length > 0 Then
            strWhereClause &= IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause & " " & strTableName & ".EmailTemplateId = '" & Replace(gudEmailTemplateId, "'", "''") & "'"
        End If

        If gudRecipientId.Length > 0 Then
            strWhereClause &= IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause & " " & strTableName & ".RecipientId = '" & Replace(gudRecipientId, "'", "''") & "'"
        End If

        If gudRecipientTypeId.Length > 0 Then
            strWhereClause &= IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause & " " & strTableName & ".RecipientTypeId = '" & Replace(gudRecipientTypeId, "'", "''") & "'"
        End If

        If dtSendTime <> #12/30/1899# Then
            strWhereClause &= IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause & " " & strTableName & ".SendTime = '" & Utilities.SqlDate(dtSendTime) & "'"
        End If

        If strParameterString.Length > 0 Then
            strWhereClause &= IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause & " " & strTableName & ".ParameterString like '%" & Replace(strParameterString, "'", "''") & "%'"
        End If

        If gudAccountId.Length > 0 Then
            strWhereClause &= IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause & " " & strTableName & ".AccountId = '" & Replace(gudAccountId, "'", "''") & "'"
        End If

        If strEmailTemplate.Length > 0 Then
            strWhereClause &= IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause & " " & strTableName & ".EmailTemplateId in (Select EmailTemplateId from tblEmailTemplate where Name like '%" & Replace(strEmailTemplate, "'", "''") & "%')"
        End If

        If strRecipient.Length > 0 Then
            strWhereClause &= IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause & " " & strTableName & ".RecipientId in (Select RecipientId from tblRecipient where Name like '%" & Replace(strRecipient, "'", "''") & "%')"
        End If

        If strRecipientType.Length > 0 Then
            strWhereClause &= IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause & " " & strTableName & ".RecipientTypeId in (Select RecipientTypeId from tblRecipientType where Name like '%" & Replace(strRecipientType, "'", "''") & "%')"
        End If

        If strAccount.Length > 0 Then
            strWhereClause &= IIf(strWhereClause = "", "", " and ")
            strWhereClause = strWhereClause & " " & strTableName & ".AccountId in (Select AccountId from tblAccount where Name like '%" & Replace(strAccount, "'", "''") & "%')"
        End If

        strSQL = strSQL & IIf(strWhereClause = "", "", " where") & strWhereClause

        ' The finished SQL goes to the inherited Search, whose ArrayList is returned unchanged.
        Return Search(strSQL)
    End Function

    ''' <summary>
    ''' Deletes by the primary-key column named on the base record, with the value quoted and its
    ''' quotes doubled, and returns the Boolean from ExecuteSQL.
    ''' </summary>
    Public Function DeleteOutgoingMessage(ByVal intOutgoingMessageId As String) As Boolean
        Dim strSQLstring As String

        strSQLstring = " Delete from " & objBaseRecordObject.GetTableName & " where " & objBaseRecordObject.GetPrimaryFieldName & " = '" & Replace(intOutgoingMessageId, "'", "''") & "'"
        Return ExecuteSQL(strSQLstring)
    End Function

End Class
