''' <summary>
''' Holds one role type row, with a Guid key and a name, for tblRoleType keyed by RoleTypeId; SetId
''' writes a new key into RoleTypeId, and GetTableLevelClassName names RoleTypes as its collection
''' class.
''' </summary>
Public Class RoleType
    Inherits BaseRecord
    Private m_gudRoleTypeId As Guid
    Private m_strName As String = ""
   
    Public Sub New()
        m_strTableName = "tblRoleType"
        m_strPrimaryFieldName = "RoleTypeId"
    End Sub

    Public Property RoleTypeId As Guid
        Get
            Return m_gudRoleTypeId
        End Get
        Set(value As Guid)
            m_gudRoleTypeId = value
           
        End Set
    End Property

    Public Property Name As String
        Get
            Return m_strName
        End Get
        Set(value As String)
            m_strName = value
           
        End Set
    End Property

    Public Overrides Sub SetId(ByVal PKId As Guid)
        Me.RoleTypeId = PKId
    End Sub

    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object

        ' copy is the implicit return variable, so a blank RoleType is returned unless bClone
        ' first passes it to the inherited Clone.
        copy = New RoleType()
        If bClone Then
            Me.Clone(copy)
        End If

    End Function

    Public Overrides Function GetTableLevelClassName() As String
        Return "RoleTypes"
    End Function

End Class
