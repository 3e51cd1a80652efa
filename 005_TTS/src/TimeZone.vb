Imports System.Data.SqlClient
Imports System.Web

''' <summary>
'''This is class file that contains SQL for database table - tblTimeZone
''' </summary>
Public Class TimeZone
    Inherits BaseRecord

    #Region " Class Level Variable(s) "


    Private m_gudTimeZoneId As Guid
    ''' <summary>
    ''' Strings start as "" rather than Nothing, so an unset field reads as empty text.
    ''' </summary>
    Private m_strName As String = ""
    Private m_strruName As String = ""
    Private m_strTimeZoneValue As String = ""


    #End Region

    #Region " Class Constructor(s) "

    ''' <summary>
    ''' Table and key names are set after MyBase.New(), because the language requires the base
    ''' constructor call to be the first statement.
    ''' </summary>
    Public Sub New()

         MyBase.New()

        'set record attributes
        'name of the database table
        MyBase.m_strTableName = "tblTimeZone"
        'name of the primary key field
        MyBase.m_strPrimaryFieldName = "TimeZoneId"

    End Sub

    #End Region

    #Region " Class Propertie(s) "
    Public Property TimeZoneId() As Guid
        Get
            Return m_gudTimeZoneId
        End Get
        Set(ByVal value As Guid)
            m_gudTimeZoneId = value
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
    Public Property ruName() As String
        Get
            Return m_strruName
        End Get
        Set(ByVal value As String)
            m_strruName = value
        End Set
    End Property
    Public Property TimeZoneValue() As String
        Get
            Return m_strTimeZoneValue
        End Get
        Set(ByVal value As String)
            m_strTimeZoneValue = value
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
        ' Puts the generic key into TimeZoneId, the property for the TimeZoneId key column.
        TimeZoneId = PKId
    End Sub
    ''' <summary>
    ''' Overrides the basc Copy Method to make a copy if the object
    ''' </summary>
    Public Overrides Function Copy(Optional bClone As Boolean = False) As Object

        ' Clone runs only when bClone is True; otherwise the caller gets a new blank TimeZone, not
        ' a copy of this one.
        Dim objThisObject As New TimeZone
        If bClone Then
            Call Clone(objThisObject) 'Copy ThisObject into the new TimeZone
        End If

        Return objThisObject

    End Function
    ''' <summary>
    ''' Returns the name of the table level class
    ''' </summary>
    Public Overrides Function GetTableLevelClassName() As String
        ' Must match the name of the TimeZones class.
        Return "TimeZones"
    End Function

    #End Region

End Class
