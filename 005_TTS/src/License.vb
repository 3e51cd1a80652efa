Imports TTS
Imports System
Imports System.Data.SqlClient


Namespace Global.TTS
''' <summary>
''' Record class for one row of tblLicense, keyed by LicenseId. The scalar fields hold column
''' values. The Status, CreatedBy, ModifyBy and Account functions turn the stored Guids into related
''' objects and cache them.
''' </summary>
Public Class License
    Inherits BaseRecord

    #Region "Attributes"
    Private m_gudLicenseId As System.Guid
    Private m_strInitialKey As String = ""
    Private m_strFinalKey As String = ""
    Private m_intLicense_ProductId As Integer = 0
    Private m_strLicense_ProductName As String = ""
    Private m_strLicense_ProductKey As String = ""
    Private m_intLicense_VersionMajor As Integer = 0
    Private m_intLicense_VersionMinner As Integer = 0
    Private m_strLicense_ClientMacAddress As String = ""
    Private m_gudStatusId As System.Guid
    ''' <summary>
    ''' Unset date fields start at a fixed default in 1900 instead of DateTime.MinValue.
    ''' </summary>
    Private m_dtStatusChangeDate As DateTime = New Date(1900, 1, 1)
    Private m_dtCreationDate As DateTime = New Date(1900, 1, 1)
    Private m_gudCreatedById As System.Guid
    Private m_dtModificationDate As DateTime = New Date(1900, 1, 1)
    Private m_dtLocalSystemDate As DateTime = New Date(1900, 1, 1)
    Private m_gudModifyById As System.Guid
    Private m_gudAccountId As System.Guid

    ''' <summary>
    ''' Caches filled on the first call of the matching function. Changing StatusId, CreatedById,
    ''' ModifyById or AccountId does not clear them, so a related object that is already cached
    ''' stays the one for the old id.
    ''' </summary>
    Private m_objStatus As Status
    Private m_objCreatedBy As Employee
    Private m_objModifyBy As Employee
    Private m_objAccount As Account

    #End Region

    #Region "Properties"
    Public Property LicenseId() As System.Guid
        Get
            Return m_gudLicenseId
        End Get
        Set(ByVal Value As System.Guid)
            m_gudLicenseId = Value
        End Set
    End Property

    Public Property InitialKey() As String
        Get
            Return m_strInitialKey
        End Get
        Set(ByVal Value As String)
            m_strInitialKey = Value
        End Set
    End Property

    Public Property FinalKey() As String
        Get
            Return m_strFinalKey
        End Get
        Set(ByVal Value As String)
            m_strFinalKey = Value
        End Set
    End Property

    Public Property License_ProductId() As Integer
        Get
            Return m_intLicense_ProductId
        End Get
        Set(ByVal Value As Integer)
            m_intLicense_ProductId = Value
        End Set
    End Property

    Public Property License_ProductName() As String
        Get
            Return m_strLicense_ProductName
        End Get
        Set(ByVal Value As String)
            m_strLicense_ProductName = Value
        End Set
    End Property

    Public Property License_ProductKey() As String
        Get
            Return m_strLicense_ProductKey
        End Get
        Set(ByVal Value As String)
            m_strLicense_ProductKey = Value
        End Set
    End Property

    Public Property License_VersionMajor() As Integer
        Get
            Return m_intLicense_VersionMajor
        End Get
        Set(ByVal Value As Integer)
            m_intLicense_VersionMajor = Value
        End Set
    End Property

    Public Property License_VersionMinner() As Integer
        Get
            Return m_intLicense_VersionMinner
        End Get
        Set(ByVal Value As Integer)
            m_intLicense_VersionMinner = Value
        End Set
    End Property

    Public Property License_ClientMacAddress() As String
        Get
            Return m_strLicense_ClientMacAddress
        End Get
        Set(ByVal Value As String)
            m_strLicense_ClientMacAddress = Value
        End Set
    End Property

    Public Property StatusId() As System.Guid
        Get
            Return m_gudStatusId
        End Get
        Set(ByVal Value As System.Guid)
            m_gudStatusId = Value
        End Set
    End Property

    Public Property StatusChangeDate() As DateTime
        Get
            Return m_dtStatusChangeDate
        End Get
        Set(ByVal Value As DateTime)
            m_dtStatusChangeDate = Value
        End Set
    End Property

    Public Property CreationDate() As DateTime
        Get
            Return m_dtCreationDate
        End Get
        Set(ByVal Value As DateTime)
            m_dtCreationDate = Value
        End Set
    End Property

    Public Property CreatedById() As System.Guid
        Get
            Return m_gudCreatedById
        End Get
        Set(ByVal Value As System.Guid)
            m_gudCreatedById = Value
        End Set
    End Property

    Public Property ModificationDate() As DateTime
        Get
            Return m_dtModificationDate
        End Get
        Set(ByVal Value As DateTime)
            m_dtModificationDate = Value
        End Set
    End Property

    Public Property LocalSystemDate() As DateTime
        Get
            Return m_dtLocalSystemDate
        End Get
        Set(ByVal Value As DateTime)
            m_dtLocalSystemDate = Value
        End Set
    End Property

    Public Property ModifyById() As System.Guid
        Get
            Return m_gudModifyById
        End Get
        Set(ByVal Value As System.Guid)
            m_gudModifyById = Value
        End Set
    End Property

    Public Property AccountId() As System.Guid
        Get
            Return m_gudAccountId
        End Get
        Set(ByVal Value As System.Guid)
            m_gudAccountId = Value
        End Set
    End Property

    #End Region

    #Region "Methods"

    Public Function Status() As Status
        ' The status is looked up by the string form of m_gudStatusId, and the first match is
        ' kept. If the list is empty the cache stays Nothing, so the next call queries again.
        If m_objStatus Is Nothing Then
            ' This empty list is replaced at once by the result of GetStatus.
            Dim arlStatus As New ArrayList()
            arlStatus = Utilities.GetStatus(m_gudStatusId.ToString(), True, False, "")

            If arlStatus.Count > 0 Then
                m_objStatus = arlStatus.Item(0)
            End If
        End If
        Return m_objStatus
    End Function

    Public Function CreatedBy() As Employee
        ' Builds a new Employees table object and looks up the creator by the string form of the
        ' Guid. If GetById returns Nothing, nothing is cached and each later call repeats the
        ' lookup.
        If m_objCreatedBy Is Nothing Then
            Dim objEmployees As TTS.Employees
            objEmployees = New TTS.Employees()

            m_objCreatedBy = objEmployees.GetById(m_gudCreatedById.ToString())
        End If
        Return m_objCreatedBy
    End Function


    Public Function ModifyBy() As Employee
        ' Same lookup as CreatedBy, but keyed by ModifyById and cached separately, so creator and
        ' modifier can differ.
        If m_objModifyBy Is Nothing Then
            Dim objEmployees As TTS.Employees
            objEmployees = New TTS.Employees()

            m_objModifyBy = objEmployees.GetById(m_gudModifyById.ToString())
        End If
        Return m_objModifyBy
    End Function

    Public Function Account() As Account
        ' Fetches the account through a new Accounts object using the string form of AccountId,
        ' and caches it while the result is not Nothing.
        If m_objAccount Is Nothing Then
            Dim objAccounts As TTS.Accounts
            objAccounts = New TTS.Accounts()

            m_objAccount = objAccounts.GetById(m_gudAccountId.ToString())
        End If
        Return m_objAccount
    End Function


    Public Overrides Sub SetId(ByVal PKId As System.Guid)
        ' Lets BaseRecord code assign the primary key without knowing the property name.
        LicenseId = PKId
    End Sub

    '************************************************************************
    '* Purpose: Return a copy of the object.
    '************************************************************************
    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
        ' Returns a new License. Clone is called only when bClone is True; otherwise all fields
        ' keep their defaults and the related-object caches are empty.
        Dim objLicense As TTS.License = New TTS.License()
        If (bClone) Then
            Me.Clone(objLicense)
        End If
        Return objLicense
    End Function


    Public Overrides Function GetTableLevelClassName() As String
        ' Name of the table-level class that pairs with this record.
        Return "Licenses"
    End Function


    Public Sub New()
        MyBase.New()

        ' Table and key names read back through BaseRecord when SQL is built for licenses.
        m_strTableName = "tblLicense"
        m_strPrimaryFieldName = "LicenseId"
    End Sub

    #End Region

End Class
End Namespace
