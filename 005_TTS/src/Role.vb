Imports Encryption

''' <summary>
''' Summary of tblRole.
''' </summary>
Public Class Role
    Inherits BaseRecord

	#Region "Member Variables"
	''' <summary>
	''' Primary key, assigned through RoleId by SetId.
	''' </summary>
	Private m_gudRoleId As Guid
	''' <summary>
	''' String fields start as empty strings rather than Nothing, so their getters return "" until a
	''' caller assigns something else.
	''' </summary>
	Private m_strName As String = ""
	Private m_strAbreviation As String = ""
    Private m_strLDAPRole As String = ""
    ''' <summary>
    ''' A new Role is not a vendor until IsVendor is set.
    ''' </summary>
    Private m_bIsVendor As Boolean = False

    #End Region

	#Region "Properties"

	Public Property RoleId As Guid
		Get
			Return m_gudRoleId
		End Get

		Set (ByVal value As Guid)
			 m_gudRoleId = value
		End Set
	End Property

	Public Property Name As String
		Get
			Return m_strName
		End Get

		Set (ByVal value As String)
			 m_strName = value
		End Set
	End Property

    Public Property Abreviation As String
        Get
            Return m_strAbreviation
        End Get

        Set(ByVal value As String)
            m_strAbreviation = value
        End Set
    End Property

    Public Property LDAPRole As String
        Get
            Return m_strLDAPRole
        End Get

        Set(ByVal value As String)
            m_strLDAPRole = value
        End Set
    End Property

    Public Property IsVendor As Boolean
        Get
            Return m_bIsVendor
        End Get

        Set(ByVal value As Boolean)
            m_bIsVendor = value
        End Set
    End Property

    #End Region

	#Region "Methods"

	Public Sub New()
		MyBase.New
		' Sets the table name tblRole and the key column RoleId for this record type.
		m_strTableName = "tblRole"
		m_strPrimaryFieldName = "RoleId"
	End Sub

	 Public Overrides Sub SetId(ByVal PKId As Guid)
		RoleId = PKId
	End Sub

	#End Region

    #Region "Functions"

    ''' <summary>
    ''' Always creates a fresh Role. The base Clone is called on it only when bClone is True;
    ''' otherwise it is returned with default values.
    ''' </summary>
    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
        Dim objCloned As New Role()
        If bClone = True Then
            Clone(objCloned)
        End If

        Return objCloned
    End Function

    ''' <summary>
    ''' Returns Roles, the collection class whose GetById RoleFile.Role uses to load a role from its
    ''' id.
    ''' </summary>
    Public Overrides Function GetTableLevelClassName() As String
        Return "Roles"
    End Function
    #End Region

End Class
