' Holds one row of tblEmployeePic, keyed by EmployeeId, with signature and picture bytes and an
' AccountId. It loads the related Employee and Account lazily through their table classes.
Imports TTS
Imports System.Data.SqlClient

Namespace Global.TTS
Public Class EmployeePic
	Inherits BaseRecord

	'Primary Key
    Private m_gudEmployeeId As Guid

    ''' <summary>
    ''' Signature and Picture hand out and keep the caller's array itself, so edits to that array
    ''' change this record.
    ''' </summary>
    Private m_Signature As Byte()

    Private m_Picture As Byte()

    Private m_gudAccountId As Guid

    ''' <summary>
    ''' Cached related records, each loaded on first access and left as is afterwards, even if the
    ''' matching id changes.
    ''' </summary>
    Private m_objEmployee As Employee
    Private m_objAccount As Account

    ''' <summary>
    ''' Sets the table and primary key column for this record type.
    ''' </summary>
    Public Sub New()
        m_strTableName = "tblEmployeePic"
        m_strPrimaryFieldName = "EmployeeId"
    End Sub

    Public Property EmployeeId() As Guid
        Get
            Return m_gudEmployeeId
        End Get
        Set(ByVal Value As Guid)
            m_gudEmployeeId = Value
        End Set
    End Property

    Public Property Signature() As Byte()
        Get
            Return m_Signature
        End Get
        Set(ByVal Value As Byte())
            m_Signature = Value
        End Set
    End Property

    Public Property Picture() As Byte()
        Get
            Return m_Picture
        End Get
        Set(ByVal Value As Byte())
            m_Picture = Value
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

    ''' <summary>
    ''' Loads by the current EmployeeId through Employees.GetById on the first call only, and later
    ''' calls return the cached object. Account below works the same way with AccountId.
    ''' </summary>
    Public Function Employee() As Employee
        If m_objEmployee Is Nothing Then
            Dim objTable As New Employees()
		    m_objEmployee = objTable.GetById(m_gudEmployeeId.ToString())
        End If
	    Return (m_objEmployee)
    End Function	
    Public Function Account() As Account
        If m_objAccount Is Nothing Then
            Dim objTable As New Accounts()
		    m_objAccount = objTable.GetById(m_gudAccountId.ToString())
        End If
	    Return (m_objAccount)
    End Function	

    ''' <summary>
    ''' Lets generic code assign the primary key, which here is EmployeeId.
    ''' </summary>
    Public Overrides Sub SetId(ByVal PKId As Guid)
        EmployeeId = PKId
    End Sub

    ''' <summary>
    ''' Without bClone the result is a new, empty EmployeePic, and with it Clone is applied to that
    ''' new object before it is returned.
    ''' </summary>
    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
		Dim myCopy As New EmployeePic
        If bClone = True Then
            Clone(myCopy)
        End If
        Return (myCopy)
    End Function

    Public Overrides Function GetTableLevelClassName() As String
        Return("EmployeePics")
    End Function
End Class
End Namespace
