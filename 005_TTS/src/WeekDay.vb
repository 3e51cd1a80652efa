Imports System.Data.SqlClient
Imports System.Web

''' <summary>
'''This is class file that contains SQL for database table - tblWeekDay
''' </summary>

Public Class WeekDay
    Inherits BaseRecord

    #Region " Class Level Variable(s) "


    Private m_gudWeekDayId As Guid
    Private m_strName As String = ""
    ''' <summary>
    ''' SortOrder starts at 0 until set. WeekDays.GetWeekDays orders its results by this value.
    ''' </summary>
    Private m_bySortOrder As Byte = 0


    #End Region

    #Region " Class Constructor(s) "

    ''' <summary>
    ''' Table and key names are set after MyBase.New(), which must be the first statement of the
    ''' constructor.
    ''' </summary>
    Public Sub New()

         MyBase.New()

        'set record attributes
        'name of the database table
        MyBase.m_strTableName = "tblWeekDay"
        'name of the primary key field
        MyBase.m_strPrimaryFieldName = "WeekDayId"

    End Sub

    #End Region

    #Region " Class Propertie(s) "
    Public Property WeekDayId() As Guid
        Get
            Return m_gudWeekDayId
        End Get
        Set(ByVal value As Guid)
            m_gudWeekDayId = value
        End Set
    End Property
    Public Property Name() As String
        Get
            Return m_strName
        End Get
        Set(ByVal value As String)
            m_strName = value
        End Set
    End Property
    Public Property SortOrder() As Byte
        Get
            Return m_bySortOrder
        End Get
        Set(ByVal value As Byte)
            m_bySortOrder = value
        End Set
    End Property

    #End Region

    #Region " Class Method(s) "

    ''' <summary>
    ''' Overrides the BaseRecord.SetId
    ''' sets the Id of this object instance
    ''' </summary>
    ''' <param name="PKId">Guid Id</param>
    Public Overrides Sub SetId(PKId As Guid)
        ' Puts the generic key into WeekDayId, the property for the WeekDayId key column.
        WeekDayId = PKId
    End Sub
    ''' <summary>
    ''' Overrides the basc Copy Method to make a copy if the object
    ''' </summary>
    Public Overrides Function Copy(Optional bClone As Boolean = False) As Object

        ' Without bClone the result is a new blank WeekDay, not a copy.
        Dim objThisObject As New WeekDay
        If bClone Then
            Call Clone(objThisObject) 'Copy ThisObject into the new WeekDay
        End If

        Return objThisObject

    End Function
    ''' <summary>
    ''' Returns the name of the table level class
    ''' </summary>
    Public Overrides Function GetTableLevelClassName() As String
        ' Must match the name of the WeekDays class.
        Return "WeekDays"
    End Function

    #End Region

End Class
