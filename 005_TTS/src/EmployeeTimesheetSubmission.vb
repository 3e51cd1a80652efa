''' <summary>
''' Record for one employee's timesheet for one month against one account, held as 31 fixed
''' date/hour pairs rather than a list. Nothing here checks that a DayN date falls in the month of
''' DateMonth, or that DayN is the Nth day of that month.
''' </summary>
Public Class EmployeeTimesheetSubmission

    Inherits BaseRecord

    ''' <summary>
    ''' The Guid fields have no initialiser, so they stay Guid.Empty until set or loaded.
    ''' </summary>
    Dim m_gudEmployeeTimesheetSubmissionId As Guid
    ''' <summary>
    ''' Key of the employee this timesheet belongs to. Employee() passes it to the lookup as text on
    ''' its first call, so the value it holds at that moment decides which employee gets cached.
    ''' </summary>
    Dim m_gudEmployeeId As Guid
    ''' <summary>
    ''' Every day date defaults to 1/1/1900 and every hour count to 0. Slots a short month does not
    ''' use, such as 29 to 31 in a 30-day month, keep these defaults unless set.
    ''' </summary>
    Dim m_dtDay31 As Date = #1/1/1900#
    ''' <summary>
    ''' Each DayN date pairs with the HourN count of the same number. The pair is the only link
    ''' between a date and its hours, since the class keeps no list or index joining them.
    ''' </summary>
    Dim m_dcHour31 As Decimal = 0
    ''' <summary>
    ''' Slot 30 is used in every month except February. In February it keeps the 1/1/1900 date and
    ''' zero hours unless a caller fills it.
    ''' </summary>
    Dim m_dtDay30 As Date = #1/1/1900#
    Dim m_dcHour30 As Decimal = 0
    ''' <summary>
    ''' Slot 29 is the only slot whose use depends on the year as well as the month. Nothing here
    ''' looks at DateMonth to decide whether it should hold a date.
    ''' </summary>
    Dim m_dtDay29 As Date = #1/1/1900#
    Dim m_dcHour29 As Decimal = 0
    Dim m_dtDay28 As Date = #1/1/1900#
    Dim m_dcHour28 As Decimal = 0
    Dim m_dtDay27 As Date = #1/1/1900#
    Dim m_dcHour27 As Decimal = 0
    Dim m_dtDay26 As Date = #1/1/1900#
    Dim m_dcHour26 As Decimal = 0
    Dim m_dtDay25 As Date = #1/1/1900#
    Dim m_dcHour25 As Decimal = 0
    Dim m_dtDay24 As Date = #1/1/1900#
    Dim m_dcHour24 As Decimal = 0
    Dim m_dtDay23 As Date = #1/1/1900#
    Dim m_dcHour23 As Decimal = 0
    Dim m_dtDay22 As Date = #1/1/1900#
    Dim m_dcHour22 As Decimal = 0
    Dim m_dtDay21 As Date = #1/1/1900#
    Dim m_dcHour21 As Decimal = 0
    Dim m_dtDay20 As Date = #1/1/1900#
    Dim m_dcHour20 As Decimal = 0
    Dim m_dtDay19 As Date = #1/1/1900#
    Dim m_dcHour19 As Decimal = 0
    Dim m_dtDay18 As Date = #1/1/1900#
    Dim m_dcHour18 As Decimal = 0
    Dim m_dtDay17 As Date = #1/1/1900#
    Dim m_dcHour17 As Decimal = 0
    Dim m_dtDay16 As Date = #1/1/1900#
    Dim m_dcHour16 As Decimal = 0
    Dim m_dtDay15 As Date = #1/1/1900#
    Dim m_dcHour15 As Decimal = 0
    Dim m_dtDay14 As Date = #1/1/1900#
    Dim m_dcHour14 As Decimal = 0
    Dim m_dtDay13 As Date = #1/1/1900#
    Dim m_dcHour13 As Decimal = 0
    Dim m_dtDay12 As Date = #1/1/1900#
    Dim m_dcHour12 As Decimal = 0
    Dim m_dtDay11 As Date = #1/1/1900#
    Dim m_dcHour11 As Decimal = 0
    Dim m_dtDay10 As Date = #1/1/1900#
    Dim m_dcHour10 As Decimal = 0
    Dim m_dtDay9 As Date = #1/1/1900#
    Dim m_dcHour9 As Decimal = 0
    Dim m_dtDay8 As Date = #1/1/1900#
    Dim m_dcHour8 As Decimal = 0
    Dim m_dtDay7 As Date = #1/1/1900#
    Dim m_dcHour7 As Decimal = 0
    Dim m_dtDay6 As Date = #1/1/1900#
    Dim m_dcHour6 As Decimal = 0
    Dim m_dtDay5 As Date = #1/1/1900#
    Dim m_dcHour5 As Decimal = 0
    Dim m_dtDay4 As Date = #1/1/1900#
    Dim m_dcHour4 As Decimal = 0
    Dim m_dtDay3 As Date = #1/1/1900#
    Dim m_dcHour3 As Decimal = 0
    Dim m_dtDay2 As Date = #1/1/1900#
    Dim m_dcHour2 As Decimal = 0
    ''' <summary>
    ''' Day1 starts at 1/1/1900 like the rest. A caller can therefore tell an unfilled slot only by
    ''' comparing the date with that default, not by a flag.
    ''' </summary>
    Dim m_dtDay1 As Date = #1/1/1900#
    ''' <summary>
    ''' Hour1 defaults to 0, like every hour slot. Any sum over Hour1 to Hour31 gets nothing from
    ''' unset slots. For example, 20 days of 7.5 hours in a 30-day month totals 150, with Hour31
    ''' still adding 0.
    ''' </summary>
    Dim m_dcHour1 As Decimal = 0
    ''' <summary>
    ''' Key of the account the hours are booked against. Account() reads it only while m_objAccount
    ''' is empty, so changing it later leaves the cached account as it was.
    ''' </summary>
    Dim m_gudAccountId As Guid
    ''' <summary>
    ''' DateMonth uses the same 1/1/1900 default, so a record whose month was never set reads as
    ''' January 1900, not as an empty value.
    ''' </summary>
    Dim m_dtDateMonth As Date = #1/1/1900#

    ''' <summary>
    ''' Cache for Employee(). It stays Nothing until a lookup returns an object, and nothing in this
    ''' class clears it again.
    ''' </summary>
    Dim m_objEmployee As Employee
    ''' <summary>
    ''' Cache for Account(). It follows the same rules as m_objEmployee and is kept apart from it,
    ''' so loading one never loads the other.
    ''' </summary>
    Dim m_objAccount As Account

    ''' <summary>
    ''' Every new record, including the one Copy builds, passes through here. Each such record
    ''' therefore starts with the table and key names already set.
    ''' </summary>
    Public Sub New()
        ' The base constructor runs before the two names below are assigned. Any value it gives
        ' those fields is replaced here.
        MyBase.New()
        ' These two names tie the record to its table and key column. The key name must stay in
        ' step with the EmployeeTimesheetSubmissionId property and with SetId.
        m_strTableName = "tblEmployeeTimesheetSubmission"
        m_strPrimaryFieldName = "EmployeeTimesheetSubmissionId"
    End Sub

    ''' <summary>
    ''' Primary key of the record. SetId writes through this setter, so both paths end in the same
    ''' field.
    ''' </summary>
    Public Property EmployeeTimesheetSubmissionId() As Guid
        Get
            ' Reads Guid.Empty until the setter or SetId has stored a key.
            Return m_gudEmployeeTimesheetSubmissionId
        End Get
        Set(ByVal value As Guid)
            m_gudEmployeeTimesheetSubmissionId = value
        End Set
    End Property

    ''' <summary>
    ''' Setting this changes only the stored key. The cached employee, if one has been loaded, is
    ''' not touched.
    ''' </summary>
    Public Property EmployeeId() As Guid
        Get
            Return m_gudEmployeeId
        End Get
        Set(ByVal value As Guid)
            m_gudEmployeeId = value
        End Set
    End Property

    ''' <summary>
    ''' In a 30-day month this slot has no matching calendar day. It keeps the 1/1/1900 default
    ''' unless a caller stores some other date.
    ''' </summary>
    Public Property Day31() As Date
        Get
            Return m_dtDay31
        End Get
        Set(ByVal value As Date)
            m_dtDay31 = value
        End Set
    End Property

    ''' <summary>
    ''' Hours are Decimal so fractional entries such as 7.5 keep their exact value. No range is
    ''' enforced here, so negative values or values above 24 are stored as given.
    ''' </summary>
    Public Property Hour31() As Decimal
        Get
            Return m_dcHour31
        End Get
        Set(ByVal value As Decimal)
            m_dcHour31 = value
        End Set
    End Property

    ''' <summary>
    ''' Like every DayN setter, this one stores any Date as given. It does no check against
    ''' DateMonth or against the other slots.
    ''' </summary>
    Public Property Day30() As Date
        Get
            Return m_dtDay30
        End Get
        Set(ByVal value As Date)
            m_dtDay30 = value
        End Set
    End Property

    ''' <summary>
    ''' Same as every HourN setter: the value is kept as given, with no rounding and no range check.
    ''' </summary>
    Public Property Hour30() As Decimal
        Get
            Return m_dcHour30
        End Get
        Set(ByVal value As Decimal)
            m_dcHour30 = value
        End Set
    End Property

    Public Property Day29() As Date
        Get
            Return m_dtDay29
        End Get
        Set(ByVal value As Date)
            m_dtDay29 = value
        End Set
    End Property

    Public Property Hour29() As Decimal
        Get
            Return m_dcHour29
        End Get
        Set(ByVal value As Decimal)
            m_dcHour29 = value
        End Set
    End Property

    ''' <summary>
    ''' Slot 28 exists in every month, so for any month it is the last slot that always has a
    ''' calendar day.
    ''' </summary>
    Public Property Day28() As Date
        Get
            Return m_dtDay28
        End Get
        Set(ByVal value As Date)
            m_dtDay28 = value
        End Set
    End Property

    Public Property Hour28() As Decimal
        Get
            Return m_dcHour28
        End Get
        Set(ByVal value As Decimal)
            m_dcHour28 = value
        End Set
    End Property

    Public Property Day27() As Date
        Get
            Return m_dtDay27
        End Get
        Set(ByVal value As Date)
            m_dtDay27 = value
        End Set
    End Property

    Public Property Hour27() As Decimal
        Get
            Return m_dcHour27
        End Get
        Set(ByVal value As Decimal)
            m_dcHour27 = value
        End Set
    End Property

    Public Property Day26() As Date
        Get
            Return m_dtDay26
        End Get
        Set(ByVal value As Date)
            m_dtDay26 = value
        End Set
    End Property

    Public Property Hour26() As Decimal
        Get
            Return m_dcHour26
        End Get
        Set(ByVal value As Decimal)
            m_dcHour26 = value
        End Set
    End Property

    Public Property Day25() As Date
        Get
            Return m_dtDay25
        End Get
        Set(ByVal value As Date)
            m_dtDay25 = value
        End Set
    End Property

    Public Property Hour25() As Decimal
        Get
            Return m_dcHour25
        End Get
        Set(ByVal value As Decimal)
            m_dcHour25 = value
        End Set
    End Property

    Public Property Day24() As Date
        Get
            Return m_dtDay24
        End Get
        Set(ByVal value As Date)
            m_dtDay24 = value
        End Set
    End Property

    Public Property Hour24() As Decimal
        Get
            Return m_dcHour24
        End Get
        Set(ByVal value As Decimal)
            m_dcHour24 = value
        End Set
    End Property

    Public Property Day23() As Date
        Get
            Return m_dtDay23
        End Get
        Set(ByVal value As Date)
            m_dtDay23 = value
        End Set
    End Property

    Public Property Hour23() As Decimal
        Get
            Return m_dcHour23
        End Get
        Set(ByVal value As Decimal)
            m_dcHour23 = value
        End Set
    End Property

    Public Property Day22() As Date
        Get
            Return m_dtDay22
        End Get
        Set(ByVal value As Date)
            m_dtDay22 = value
        End Set
    End Property

    Public Property Hour22() As Decimal
        Get
            Return m_dcHour22
        End Get
        Set(ByVal value As Decimal)
            m_dcHour22 = value
        End Set
    End Property

    Public Property Day21() As Date
        Get
            Return m_dtDay21
        End Get
        Set(ByVal value As Date)
            m_dtDay21 = value
        End Set
    End Property

    Public Property Hour21() As Decimal
        Get
            Return m_dcHour21
        End Get
        Set(ByVal value As Decimal)
            m_dcHour21 = value
        End Set
    End Property

    Public Property Day20() As Date
        Get
            Return m_dtDay20
        End Get
        Set(ByVal value As Date)
            m_dtDay20 = value
        End Set
    End Property

    Public Property Hour20() As Decimal
        Get
            Return m_dcHour20
        End Get
        Set(ByVal value As Decimal)
            m_dcHour20 = value
        End Set
    End Property

    Public Property Day19() As Date
        Get
            Return m_dtDay19
        End Get
        Set(ByVal value As Date)
            m_dtDay19 = value
        End Set
    End Property

    Public Property Hour19() As Decimal
        Get
            Return m_dcHour19
        End Get
        Set(ByVal value As Decimal)
            m_dcHour19 = value
        End Set
    End Property

    Public Property Day18() As Date
        Get
            Return m_dtDay18
        End Get
        Set(ByVal value As Date)
            m_dtDay18 = value
        End Set
    End Property

    Public Property Hour18() As Decimal
        Get
            Return m_dcHour18
        End Get
        Set(ByVal value As Decimal)
            m_dcHour18 = value
        End Set
    End Property

    Public Property Day17() As Date
        Get
            Return m_dtDay17
        End Get
        Set(ByVal value As Date)
            m_dtDay17 = value
        End Set
    End Property

    Public Property Hour17() As Decimal
        Get
            Return m_dcHour17
        End Get
        Set(ByVal value As Decimal)
            m_dcHour17 = value
        End Set
    End Property

    Public Property Day16() As Date
        Get
            Return m_dtDay16
        End Get
        Set(ByVal value As Date)
            m_dtDay16 = value
        End Set
    End Property

    Public Property Hour16() As Decimal
        Get
            Return m_dcHour16
        End Get
        Set(ByVal value As Decimal)
            m_dcHour16 = value
        End Set
    End Property

    ''' <summary>
    ''' Slots 1 to 15 and 16 to 31 share one shape. Splitting the month in half therefore needs only
    ''' a choice of which property numbers to read.
    ''' </summary>
    Public Property Day15() As Date
        Get
            Return m_dtDay15
        End Get
        Set(ByVal value As Date)
            m_dtDay15 = value
        End Set
    End Property

    Public Property Hour15() As Decimal
        Get
            Return m_dcHour15
        End Get
        Set(ByVal value As Decimal)
            m_dcHour15 = value
        End Set
    End Property

    Public Property Day14() As Date
        Get
            Return m_dtDay14
        End Get
        Set(ByVal value As Date)
            m_dtDay14 = value
        End Set
    End Property

    Public Property Hour14() As Decimal
        Get
            Return m_dcHour14
        End Get
        Set(ByVal value As Decimal)
            m_dcHour14 = value
        End Set
    End Property

    Public Property Day13() As Date
        Get
            Return m_dtDay13
        End Get
        Set(ByVal value As Date)
            m_dtDay13 = value
        End Set
    End Property

    Public Property Hour13() As Decimal
        Get
            Return m_dcHour13
        End Get
        Set(ByVal value As Decimal)
            m_dcHour13 = value
        End Set
    End Property

    Public Property Day12() As Date
        Get
            Return m_dtDay12
        End Get
        Set(ByVal value As Date)
            m_dtDay12 = value
        End Set
    End Property

    Public Property Hour12() As Decimal
        Get
            Return m_dcHour12
        End Get
        Set(ByVal value As Decimal)
            m_dcHour12 = value
        End Set
    End Property

    Public Property Day11() As Date
        Get
            Return m_dtDay11
        End Get
        Set(ByVal value As Date)
            m_dtDay11 = value
        End Set
    End Property

    Public Property Hour11() As Decimal
        Get
            Return m_dcHour11
        End Get
        Set(ByVal value As Decimal)
            m_dcHour11 = value
        End Set
    End Property

    Public Property Day10() As Date
        Get
            Return m_dtDay10
        End Get
        Set(ByVal value As Date)
            m_dtDay10 = value
        End Set
    End Property

    Public Property Hour10() As Decimal
        Get
            Return m_dcHour10
        End Get
        Set(ByVal value As Decimal)
            m_dcHour10 = value
        End Set
    End Property

    Public Property Day9() As Date
        Get
            Return m_dtDay9
        End Get
        Set(ByVal value As Date)
            m_dtDay9 = value
        End Set
    End Property

    Public Property Hour9() As Decimal
        Get
            Return m_dcHour9
        End Get
        Set(ByVal value As Decimal)
            m_dcHour9 = value
        End Set
    End Property

    Public Property Day8() As Date
        Get
            Return m_dtDay8
        End Get
        Set(ByVal value As Date)
            m_dtDay8 = value
        End Set
    End Property

    Public Property Hour8() As Decimal
        Get
            Return m_dcHour8
        End Get
        Set(ByVal value As Decimal)
            m_dcHour8 = value
        End Set
    End Property

    Public Property Day7() As Date
        Get
            Return m_dtDay7
        End Get
        Set(ByVal value As Date)
            m_dtDay7 = value
        End Set
    End Property

    Public Property Hour7() As Decimal
        Get
            Return m_dcHour7
        End Get
        Set(ByVal value As Decimal)
            m_dcHour7 = value
        End Set
    End Property

    Public Property Day6() As Date
        Get
            Return m_dtDay6
        End Get
        Set(ByVal value As Date)
            m_dtDay6 = value
        End Set
    End Property

    Public Property Hour6() As Decimal
        Get
            Return m_dcHour6
        End Get
        Set(ByVal value As Decimal)
            m_dcHour6 = value
        End Set
    End Property

    Public Property Day5() As Date
        Get
            Return m_dtDay5
        End Get
        Set(ByVal value As Date)
            m_dtDay5 = value
        End Set
    End Property

    Public Property Hour5() As Decimal
        Get
            Return m_dcHour5
        End Get
        Set(ByVal value As Decimal)
            m_dcHour5 = value
        End Set
    End Property

    Public Property Day4() As Date
        Get
            Return m_dtDay4
        End Get
        Set(ByVal value As Date)
            m_dtDay4 = value
        End Set
    End Property

    Public Property Hour4() As Decimal
        Get
            Return m_dcHour4
        End Get
        Set(ByVal value As Decimal)
            m_dcHour4 = value
        End Set
    End Property

    Public Property Day3() As Date
        Get
            Return m_dtDay3
        End Get
        Set(ByVal value As Date)
            m_dtDay3 = value
        End Set
    End Property

    Public Property Hour3() As Decimal
        Get
            Return m_dcHour3
        End Get
        Set(ByVal value As Decimal)
            m_dcHour3 = value
        End Set
    End Property

    Public Property Day2() As Date
        Get
            Return m_dtDay2
        End Get
        Set(ByVal value As Date)
            m_dtDay2 = value
        End Set
    End Property

    Public Property Hour2() As Decimal
        Get
            Return m_dcHour2
        End Get
        Set(ByVal value As Decimal)
            m_dcHour2 = value
        End Set
    End Property

    ''' <summary>
    ''' Day1 is the first slot of the month. The class still does not require it to equal the first
    ''' of the month held in DateMonth.
    ''' </summary>
    Public Property Day1() As Date
        Get
            Return m_dtDay1
        End Get
        Set(ByVal value As Date)
            m_dtDay1 = value
        End Set
    End Property

    Public Property Hour1() As Decimal
        Get
            Return m_dcHour1
        End Get
        Set(ByVal value As Decimal)
            m_dcHour1 = value
        End Set
    End Property

    ''' <summary>
    ''' Setting this changes only the key. Account() keeps returning whatever it cached before the
    ''' change.
    ''' </summary>
    Public Property AccountId() As Guid
        Get
            Return m_gudAccountId
        End Get
        Set(ByVal value As Guid)
            m_gudAccountId = value
        End Set
    End Property

    ''' <summary>
    ''' DateMonth is a full Date, so it also carries a day and a time. Nothing here trims it to the
    ''' first of the month.
    ''' </summary>
    Public Property DateMonth() As Date
        Get
            Return m_dtDateMonth
        End Get
        Set(ByVal value As Date)
            m_dtDateMonth = value
        End Set
    End Property

    ''' <summary>
    ''' Loads the employee on first call and caches it in m_objEmployee. Setting EmployeeId
    ''' afterwards does not clear the cache, so this keeps returning the employee loaded first.
    ''' </summary>
    Public Function Employee() As Employee
        ' A lookup that returns Nothing leaves the cache empty, so the next call queries again.
        If m_objEmployee Is Nothing Then
            ' A new Employees collection is built on every uncached call. Repeated calls after a
            ' lookup that returned Nothing therefore each build one again.
            Dim objEmployees As New Employees()
            ' The key is passed as Guid.ToString(), the 36-character hyphenated form.
            m_objEmployee = objEmployees.GetById(m_gudEmployeeId.ToString())
        End If
        ' Returns the cached object, or Nothing if no lookup has yet given back an object.
        Return m_objEmployee
    End Function

    ''' <summary>
    ''' Same load-once caching as Employee. Changing AccountId after the first call does not reload
    ''' the account.
    ''' </summary>
    Public Function Account() As Account
        ' The check is on the cached object, not on the key. A key changed after loading is never
        ' noticed here.
        If m_objAccount Is Nothing Then
            ' A new Accounts collection is created for each lookup attempt and dropped once the
            ' result is stored.
            Dim objAccounts As New Accounts()
            ' The account key goes to GetById as text from Guid.ToString(), the same form
            ' Employee() uses for its key.
            m_objAccount = objAccounts.GetById(m_gudAccountId.ToString())
        End If
        ' Returns the cached account, or Nothing while no lookup has returned one.
        Return m_objAccount
    End Function

    ''' <summary>
    ''' Routes the new key through the property so the id is stored in the same field the property
    ''' reads.
    ''' </summary>
    Public Overrides Sub SetId(ByVal PKId As System.Guid)
        ' Going through the property means any later change to how the key is stored needs to be
        ' made in the property alone.
        EmployeeTimesheetSubmissionId = PKId
    End Sub

    ''' <summary>
    ''' Without bClone this returns a fresh record with only the constructor defaults: table name,
    ''' key name, 1/1/1900 dates and zero hours. None of this record's values are carried over.
    ''' </summary>
    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
        ' The New call runs the constructor, so the copy already has its table and key names
        ' before Clone is reached.
        Dim objCopy As New EmployeeTimesheetSubmission()
        ' bClone defaults to False, so a plain Copy() call yields an empty record of this type.
        If bClone Then
            ' Clone is given the new object to fill. Whatever it copies decides how complete the
            ' clone is.
            Clone(objCopy)
        End If
        ' The copy is returned typed as Object, so callers cast it back to
        ' EmployeeTimesheetSubmission to reach its properties.
        Return objCopy
    End Function

    ''' <summary>
    ''' Returns the plural name, which differs from the table name set in the constructor.
    ''' </summary>
    Public Overrides Function GetTableLevelClassName() As String
        ' This name is fixed text. It does not change with m_strTableName or with the class name.
        Return "EmployeeTimesheetSubmissions"
    End Function

End Class
