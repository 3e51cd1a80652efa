''' <summary>
''' Maps rows of tblEmailServerInfo to objects and offers queries and deletes over that table.
''' EmailServerInfo holds one row's columns as properties, and its constructor tells the base record
''' which table and key column it maps to. EmailServerInfos is built around one such prototype
''' record. Its methods take table and key names from objBaseRecordObject when composing SQL. Both
''' query methods share one filter scheme: each argument left at its default adds no condition, and
''' the rest are joined with and. One returns a raw DataTable and the other returns whatever Search
''' yields.
''' </summary>
Public Class EmailServerInfo
    Inherits BaseRecord

    Private m_gudEmailServerInfoId As System.Guid
    Private m_strSMTPServerName As String = ""
    Private m_strAdministratorEmailAddress As String = ""
    Private m_strSMTPUserName As String = ""
    Private m_strSMTPUserPassword As String = ""
    Private m_strRequestMailTo As String = ""
    Private m_bAllowEmail As Boolean = False
    ''' <summary>
    ''' Zero is also the value the query methods treat as "no port filter", so a record with port 0
    ''' cannot be searched for by port.
    ''' </summary>
    Private m_intSMTPPort As Integer = 0
    Private m_bSTMPSSL As Boolean = False

    Public Sub New()
        MyBase.New()
        ' Sets the table and key column names held by the base record; the table class builds its
        ' SELECT and DELETE statements from these through GetTableName and GetPrimaryFieldName.
        m_strTableName = "tblEmailServerInfo"
        m_strPrimaryFieldName = "EmailServerInfoId"
    End Sub

    Public Property EmailServerInfoId() As System.Guid
        Get
            Return m_gudEmailServerInfoId
        End Get
        Set(ByVal Value As System.Guid)
            m_gudEmailServerInfoId = Value
        End Set
    End Property
    Public Property SMTPServerName() As String
        Get
            Return m_strSMTPServerName
        End Get
        Set(ByVal Value As String)
            m_strSMTPServerName = Value
        End Set
    End Property
    Public Property AdministratorEmailAddress() As String
        Get
            Return m_strAdministratorEmailAddress
        End Get
        Set(ByVal Value As String)
            m_strAdministratorEmailAddress = Value
        End Set
    End Property
    Public Property SMTPUserName() As String
        Get
            Return m_strSMTPUserName
        End Get
        Set(ByVal Value As String)
            m_strSMTPUserName = Value
        End Set
    End Property
    Public Property SMTPUserPassword() As String
        Get
            Return m_strSMTPUserPassword
        End Get
        Set(ByVal Value As String)
            m_strSMTPUserPassword = Value
        End Set
    End Property
    Public Property RequestMailTo() As String
        Get
            Return m_strRequestMailTo
        End Get
        Set(ByVal Value As String)
            m_strRequestMailTo = Value
        End Set
    End Property
    Public Property AllowEmail() As Boolean
        Get
            Return m_bAllowEmail
        End Get
        Set(ByVal Value As Boolean)
            m_bAllowEmail = Value
        End Set
    End Property
    Public Property SMTPPort() As Integer
        Get
            Return m_intSMTPPort
        End Get
        Set(ByVal Value As Integer)
            m_intSMTPPort = Value
        End Set
    End Property
    Public Property STMPSSL() As Boolean
        Get
            Return m_bSTMPSSL
        End Get
        Set(ByVal Value As Boolean)
            m_bSTMPSSL = Value
        End Set
    End Property
    ''' <summary>
    ''' Routes the base class's key assignment to EmailServerInfoId, the property that holds this
    ''' record's primary key.
    ''' </summary>
    Public Overrides Sub SetId(ByVal PKId As System.Guid)
        EmailServerInfoId = PKId
    End Sub

    ''' <summary>
    ''' Always returns a new EmailServerInfo. Clone is applied to it only when bClone is True;
    ''' otherwise the copy keeps the field defaults of empty strings, False flags and port 0.
    ''' </summary>
    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
        Dim myCopy = New EmailServerInfo()
        If bClone = True Then
            Clone(myCopy)
        End If
        Return myCopy
    End Function
    ''' <summary>
    ''' Names the collection class that pairs with this record type.
    ''' </summary>
    Public Overrides Function GetTableLevelClassName() As String
        Return "EmailServerInfos"
    End Function
End Class
Public Class EmailServerInfos
    Inherits BaseTable

    ''' <summary>
    ''' The fresh EmailServerInfo passed here serves as the prototype, and the methods below read
    ''' the table and key names from objBaseRecordObject.
    ''' </summary>
    Public Sub New()
        MyBase.New(New EmailServerInfo)
    End Sub

    ''' <summary>
    ''' Builds a SELECT and returns the first table of the result. The id must match exactly, while
    ''' the other text filters match anywhere in the column through like '%value%'. For example,
    ''' strSMTPServerName "mail" with intSMTPPort 25 gives SELECT * FROM the table, then where
    ''' Table.SMTPServerName like '%mail%' and Table.SMTPPort = 25. Flags filter only when True, and
    ''' the port only when above zero.
    ''' </summary>
    Public Function GetEmailServerInfoDataTable(Optional ByVal gudEmailServerInfoId As String = "", Optional ByVal strSMTPServerName As String = "", Optional ByVal strAdministratorEmailAddress As String = "", Optional ByVal strSMTPUserName As String = "", Optional ByVal strSMTPUserPassword As String = "", Optional ByVal strRequestMailTo As String = "", Optional ByVal bAllowEmail As Boolean = False, Optional ByVal intSMTPPort As Integer = 0, Optional ByVal bSTMPSSL As Boolean = False, Optional ByVal strfield() As String = Nothing, Optional ByVal strJoin() As String = Nothing) As DataTable
        Dim strSQL = " SELECT "
        Dim strTable = objBaseRecordObject.GetTableName()
        Dim strWhere As String = ""

        ' Without a field list, every column is selected. Otherwise the names are joined with ", "
        ' and FROM follows the last one, so {"SMTPPort","AllowEmail"} gives SELECT SMTPPort,
        ' AllowEmail FROM plus the table name.
        If strfield Is Nothing Then
            strSQL = strSQL & " * FROM " & objBaseRecordObject.GetTableName()
        Else
            Dim intLoop As Integer = 0
            For Each strField1 In strfield
                If intLoop = strfield.Count - 1 Then
                    strSQL = strSQL & strField1 & " FROM " & objBaseRecordObject.GetTableName()
                Else
                    strSQL = strSQL & strField1 & ", "
                End If
                intLoop += 1
            Next
        End If
        ' Join clauses are appended as given after the FROM, each preceded by one space, so each
        ' must be complete SQL with its own ON condition.
        If Not strJoin Is Nothing Then
            For Each strJoin1 In strJoin
                strSQL = strSQL & " " & strJoin1
            Next
        End If

        ' Only the id is compared with =. Single quotes in every text value are doubled so they
        ' stay inside the SQL string literal.
        If gudEmailServerInfoId.Length > 0 Then
            ' Adds " and " only when a condition already exists, so the first condition starts the
            ' clause without it. Columns are qualified with the table name, which keeps them
            ' unambiguous when strJoin brings in other tables.
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTable & ".EmailServerInfoId = '" & gudEmailServerInfoId.Replace("'", "''") & "'"
        End If
        If strSMTPServerName.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTable & ".SMTPServerName like '%" & strSMTPServerName.Replace("'", "''") & "%'"
        End If
        If strAdministratorEmailAddress.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTable & ".AdministratorEmailAddress like '%" & strAdministratorEmailAddress.Replace("'", "''") & "%'"
        End If
        If strSMTPUserName.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTable & ".SMTPUserName like '%" & strSMTPUserName.Replace("'", "''") & "%'"
        End If
        If strSMTPUserPassword.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTable & ".SMTPUserPassword like '%" & strSMTPUserPassword.Replace("'", "''") & "%'"
        End If
        If strRequestMailTo.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTable & ".RequestMailTo like '%" & strRequestMailTo.Replace("'", "''") & "%'"
        End If
        ' Boolean filters add a condition only for True, so passing False means no filter rather
        ' than AllowEmail = 0.
        If bAllowEmail = True Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTable & ".AllowEmail =  1"
        End If
        ' The port is concatenated as a bare number without quotes.
        If intSMTPPort > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTable & ".SMTPPort = " & intSMTPPort & ""
        End If
        If bSTMPSSL = True Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTable & ".STMPSSL =  1"
        End If

        ' " where" is added only if at least one filter was set. Each condition already begins
        ' with a space, so the text reads " where Table.Column ...".
        strSQL = strSQL + IIf(strWhere = "", "", " where") + strWhere
        Dim DT As DataTable = BaseTable.GetDataSet(strSQL).Tables(0)
        Return DT
    End Function
    ''' <summary>
    ''' Applies the same filters as GetEmailServerInfoDataTable but always selects every column,
    ''' takes no joins and passes the SQL to Search. A change to one filter block must be repeated
    ''' in the other method to keep the two in step.
    ''' </summary>
    Public Function GetEmailServerInfos(Optional ByVal gudEmailServerInfoId As String = "", Optional ByVal strSMTPServerName As String = "", Optional ByVal strAdministratorEmailAddress As String = "", Optional ByVal strSMTPUserName As String = "", Optional ByVal strSMTPUserPassword As String = "", Optional ByVal strRequestMailTo As String = "", Optional ByVal bAllowEmail As Boolean = False, Optional ByVal intSMTPPort As Integer = 0, Optional ByVal bSTMPSSL As Boolean = False) As System.Collections.ArrayList
        Dim strSQL = " SELECT * FROM " & objBaseRecordObject.GetTableName()
        Dim strTable = objBaseRecordObject.GetTableName()
        Dim strWhere As String = ""
        If gudEmailServerInfoId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTable & ".EmailServerInfoId = '" & gudEmailServerInfoId.Replace("'", "''") & "'"
        End If
        If strSMTPServerName.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTable & ".SMTPServerName like '%" & strSMTPServerName.Replace("'", "''") & "%'"
        End If
        If strAdministratorEmailAddress.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTable & ".AdministratorEmailAddress like '%" & strAdministratorEmailAddress.Replace("'", "''") & "%'"
        End If
        If strSMTPUserName.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTable & ".SMTPUserName like '%" & strSMTPUserName.Replace("'", "''") & "%'"
        End If
        If strSMTPUserPassword.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTable & ".SMTPUserPassword like '%" & strSMTPUserPassword.Replace("'", "''") & "%'"
        End If
        If strRequestMailTo.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTable & ".RequestMailTo like '%" & strRequestMailTo.Replace("'", "''") & "%'"
        End If
        If bAllowEmail = True Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTable & ".AllowEmail =  1"
        End If
        If intSMTPPort > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTable & ".SMTPPort = " & intSMTPPort & ""
        End If
        If bSTMPSSL = True Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTable & ".STMPSSL =  1"
        End If

        strSQL = strSQL + IIf(strWhere = "", "", " where") + strWhere
        Return Search(strSQL)
    End Function
    ''' <summary>
    ''' Deletes rows whose primary key column equals the given text, quoted and with single quotes
    ''' doubled; the Boolean from ExecuteSQL is returned unchanged.
    ''' </summary>
    Public Function DeleteEmailServerInfo(ByVal intEmailServerInfoId As String) As Boolean
        Dim strSQL As String = " Delete from " & objBaseRecordObject.GetTableName() & " where " & objBaseRecordObject.GetPrimaryFieldName() & " = '" & Replace(intEmailServerInfoId, "'", "''") & "'"
        Return ExecuteSQL(strSQL)
    End Function
End Class
