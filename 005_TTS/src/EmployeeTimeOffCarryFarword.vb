''' <summary>
''' Holds one carry-forward entry for an employee and a time-off type: a date plus an old and a new
''' integer value, with every field defaulting to an empty Guid, 1/1/1900 or 0. The constructor sets
''' the table and primary-key field names on the inherited BaseRecord fields. Employee and
''' TimeOffType load their related objects on first call through the matching collection class's
''' GetById and cache them. SetId, Copy and GetTableLevelClassName supply the base class with a key
''' setter, a new instance and the name of the collection class EmployeeTimeOffCarryFarwords.
''' </summary>
Public Class EmployeeTimeOffCarryFarword
    Inherits BaseRecord

    Private m_gudEmployeeTimeOffCarryFarwordId As System.Guid
    Private m_gudEmployeeId As System.Guid
    ''' <summary>
    ''' #1/1/1900# is the same value EmployeeTimeOffCarryFarwords' query treats as "no date filter".
    ''' </summary>
    Private m_dtCarryFarwordDate As Date = #1/1/1900#
    Private m_gudTimeOffTypeId As System.Guid
    Private m_intOldValue As Integer = 0
    Private m_intNewValue As Integer = 0

    Private m_objEmployee As Employee
	Private m_objTimeOffType As TimeOffType

    Public Sub New()
        m_strTableName = "tblEmployeeTimeOffCarryFarword"
        m_strPrimaryFieldName = "EmployeeTimeOffCarryFarwordId"
    End Sub

	Public Property EmployeeTimeOffCarryFarwordId() As System.Guid
		Get
			Return (m_gudEmployeeTimeOffCarryFarwordId)
		End Get
		Set(ByVal Value As System.Guid)
			m_gudEmployeeTimeOffCarryFarwordId = Value
		End Set
	End Property

	Public Property EmployeeId() As System.Guid
		Get
			Return (m_gudEmployeeId)
		End Get
		Set(ByVal Value As System.Guid)
			m_gudEmployeeId = Value
		End Set
	End Property

	Public Property CarryFarwordDate() As DateTime
		Get
			Return (m_dtCarryFarwordDate)
		End Get
		Set(ByVal Value As DateTime)
			m_dtCarryFarwordDate = Value
		End Set
	End Property

	Public Property TimeOffTypeId() As System.Guid
		Get
			Return (m_gudTimeOffTypeId)
		End Get
		Set(ByVal Value As System.Guid)
			m_gudTimeOffTypeId = Value
		End Set
	End Property

	Public Property OldValue() As Integer
		Get
			Return (m_intOldValue)
		End Get
		Set(ByVal Value As Integer)
			m_intOldValue = Value
		End Set
	End Property

	Public Property NewValue() As Integer
		Get
			Return (m_intNewValue)
		End Get
		Set(ByVal Value As Integer)
			m_intNewValue = Value
		End Set
	End Property

	Public Function Employee() As Employee
		' The cached employee is not cleared when EmployeeId changes, so set the id before the
		' first call; if GetById gives Nothing, the next call looks it up again.
		If m_objEmployee Is Nothing Then
			Dim objEmployees As New Employees
			m_objEmployee = objEmployees.GetById(m_gudEmployeeId.ToString)
		End If
		Employee = m_objEmployee
	End Function

	Public Function TimeOffType() As TimeOffType
		If m_objTimeOffType Is Nothing Then
			Dim objTimeOffTypes As New TimeOffTypes
			m_objTimeOffType = objTimeOffTypes.GetById(m_gudTimeOffTypeId.ToString)
		End If
		Return (m_objTimeOffType)
	End Function

    Public Overrides Sub SetId(ByVal PKId As System.Guid)
        EmployeeTimeOffCarryFarwordId = PKId
    End Sub

    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
        Dim NewObject As New EmployeeTimeOffCarryFarword
        ' Only when bClone is True is Me.Clone applied to the new instance; otherwise a blank
        ' default record is returned.
        If bClone = True Then
            Me.Clone(NewObject)
        End If
        Return (NewObject)
    End Function

    Public Overrides Function GetTableLevelClassName() As String
        Return ("EmployeeTimeOffCarryFarwords")
    End Function


End Class
