' Stand-in for the java.lang / java.util / java.io types of the IKVM runtime that MPXJ for .NET
' exposes and that 004_DalmeNex passes to it or gets back from it (Integer, Number, Date, Locale,
' List, ByteArrayInputStream). No package registry serves MPXJ/IKVM; see MPXJ.vb.
Imports System.Globalization

Namespace java.lang

    ''' <summary>A boxed number (java.lang.Number).</summary>
    Public Class Number
        Protected ReadOnly dblValue As Double

        Public Sub New(value As Double)
            dblValue = value
        End Sub

        Public Function doubleValue() As Double
            Return dblValue
        End Function

        Public Function intValue() As Integer
            Return CInt(Math.Truncate(dblValue))
        End Function

        Public Overrides Function ToString() As String
            Return dblValue.ToString(CultureInfo.InvariantCulture)
        End Function
    End Class

    ''' <summary>java.lang.Integer.</summary>
    Public Class [Integer]
        Inherits Number

        Public Sub New(value As Integer)
            MyBase.New(value)
        End Sub
    End Class

    ''' <summary>java.lang.Double.</summary>
    Public Class [Double]
        Inherits Number

        Public Sub New(value As Double)
            MyBase.New(value)
        End Sub
    End Class

End Namespace

Namespace java.util

    ''' <summary>java.util.Date over a .NET DateTime.</summary>
    Public Class [Date]
        Private ReadOnly dtValue As DateTime

        Public Sub New(value As DateTime)
            dtValue = value
        End Sub

        Public Function ToDateTime() As DateTime
            Return dtValue
        End Function

        ''' <summary>The date and time in the current culture's general format, which DateTime.Parse reads back.</summary>
        Public Function toLocaleString() As String
            Return dtValue.ToString(CultureInfo.CurrentCulture)
        End Function

        Public Overrides Function ToString() As String
            Return toLocaleString()
        End Function
    End Class

    ''' <summary>java.util.Locale.</summary>
    Public Class Locale
        Public Shared ReadOnly ENGLISH As New Locale("en")

        Private ReadOnly strLanguage As String

        Public Sub New(language As String)
            strLanguage = language
        End Sub

        Public Function getLanguage() As String
            Return strLanguage
        End Function
    End Class

    ''' <summary>java.util.List.</summary>
    Public Interface List
        Inherits IEnumerable
        Function size() As Integer
        Function [get](index As Integer) As Object
        Function toArray() As Object()
        Function isEmpty() As Boolean
    End Interface

    ''' <summary>java.util.ArrayList.</summary>
    Public Class ArrayList
        Implements List

        Private ReadOnly objItems As New System.Collections.Generic.List(Of Object)

        Public Function add(item As Object) As Boolean
            objItems.Add(item)
            Return True
        End Function

        Public Function size() As Integer Implements List.size
            Return objItems.Count
        End Function

        Public Function [get](index As Integer) As Object Implements List.get
            Return objItems(index)
        End Function

        Public Function toArray() As Object() Implements List.toArray
            Return objItems.ToArray()
        End Function

        Public Function isEmpty() As Boolean Implements List.isEmpty
            Return objItems.Count = 0
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return objItems.GetEnumerator()
        End Function
    End Class

End Namespace

Namespace java.io

    ''' <summary>java.io.InputStream.</summary>
    Public MustInherit Class InputStream
        ''' <summary>The next byte (0-255), or -1 at the end.</summary>
        Public MustOverride Function read() As Integer

        ''' <summary>All bytes left in the stream.</summary>
        Public Function ReadAllBytes() As Byte()
            Dim objBytes As New System.IO.MemoryStream
            Dim intByte As Integer = read()
            While intByte >= 0
                objBytes.WriteByte(CByte(intByte))
                intByte = read()
            End While
            Return objBytes.ToArray()
        End Function

        Public Overridable Sub close()
        End Sub
    End Class

    ''' <summary>java.io.ByteArrayInputStream.</summary>
    Public Class ByteArrayInputStream
        Inherits InputStream

        Private ReadOnly bytBuffer As Byte()
        Private intPosition As Integer

        Public Sub New(buf As Byte())
            bytBuffer = If(buf, New Byte() {})
        End Sub

        Public Overrides Function read() As Integer
            If intPosition >= bytBuffer.Length Then Return -1
            intPosition += 1
            Return bytBuffer(intPosition - 1)
        End Function
    End Class

End Namespace
