Imports Encryption

''' <summary>
''' Summary of tblResetAt.
''' </summary>
Public Class ResetAt
    Inherits BaseRecord

	#Region "Member Variables"
	''' <summary>
	''' Primary key; SetId writes it through ResetAtId.
	''' </summary>
	Private m_gudResetAtId As Guid
	Private m_strName As String = ""
    ''' <summary>
    ''' Byte limits SortOrder to 0–255, and ResetAts orders every query by this column.
    ''' </summary>
    Private m_bySortOrder As Byte = 0
    #End Region

	#Region "Properties"

	Public Property ResetAtId As Guid
		Get
			Return m_gudResetAtId
		End Get

		Set (ByVal value As Guid)
            m_gudResetAtId = value
		End Set
	End Property

    Public Property Name As String
        Get
            Return m_strName
        End Get

        Set(ByVal value As String)
            m_strName = value
        End Set
    End Property

    Public Property SortOrder As Byte
        Get
            Return m_bySortOrder
        End Get

        Set(value As Byte)
            m_bySortOrder = value
        End Set
    End Property
#End Region

	#Region "Methods"

	Public Sub New()
		MyBase.New
		' Sets the table and key column names for this record. They must agree with the column
		' names that ResetAts hard-codes: ResetAtId, Name and SortOrder.
		m_strTableName = "tblResetAt"
		m_strPrimaryFieldName = "ResetAtId"
	End Sub

	 Public Overrides Sub SetId(ByVal PKId As Guid)
        ResetAtId = PKId
    End Sub

    #End Region

    #Region "Functions"

    ''' <summary>
    ''' Always builds a fresh ResetAt. It is passed to the base Clone only when bClone is True;
    ''' otherwise it is returned empty.
    ''' </summary>
    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
        Dim objCloned As New ResetAt()
        If bClone = True Then
            Clone(objCloned)
        End If

        Return objCloned
    End Function

    ''' <summary>
    ''' Returns the name of ResetAts, the BaseTable subclass built around this record type.
    ''' </summary>
    Public Overrides Function GetTableLevelClassName() As String
        Return "ResetAts"
    End Function
#End Region
End Class
