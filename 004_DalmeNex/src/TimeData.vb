''' <summary>
''' Holds four integers, Min, Hour, Index and Per, each exposed as a read-write property over its
''' own private field with no validation, so any value, negative or out of range, is stored and
''' returned unchanged, and each starts at zero.
''' </summary>
Public Class TimeData
    Private m_intMin, m_intHour, m_intIndex, m_intPer As Integer
    Public Property Min As Integer
        Get
            Return m_intMin
        End Get
        Set(value As Integer)
            m_intMin = value
        End Set
    End Property
    Public Property Hour As Integer
        Get
            Return m_intHour
        End Get
        Set(value As Integer)
            m_intHour = value
        End Set
    End Property
    Public Property Index As Integer
        Get
            Return m_intIndex
        End Get
        Set(value As Integer)
            m_intIndex = value
        End Set
    End Property
    Public Property Per As Integer
        Get
            Return m_intPer
        End Get
        Set(value As Integer)
            m_intPer = value
        End Set
    End Property
End Class
