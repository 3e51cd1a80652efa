' Stands in for SQL Server's TDS wire layer: packet framing, the tokens the server sends
' (ENVCHANGE, LOGINACK, COLMETADATA, ROW, TABNAME, COLINFO, DONE, ERROR, INFO) and the decoding
' of RPC parameter values the client sends.
Imports System.Net.Sockets

Public Module TdsConst
    Public Const PKT_SQLBATCH As Byte = 1
    Public Const PKT_RPC As Byte = 3
    Public Const PKT_REPLY As Byte = 4
    Public Const PKT_ATTENTION As Byte = 6
    Public Const PKT_TRANSMGR As Byte = 14
    Public Const PKT_LOGIN7 As Byte = 16
    Public Const PKT_SSPI As Byte = 17
    Public Const PKT_PRELOGIN As Byte = 18

    Public Const DONE_FINAL As UShort = 0
    Public Const DONE_MORE As UShort = 1
    Public Const DONE_ERROR As UShort = 2
    Public Const DONE_COUNT As UShort = &H10

    Public Const CMD_SELECT As UShort = &HC1
    Public Const CMD_INSERT As UShort = &HC3
    Public Const CMD_DELETE As UShort = &HC4
    Public Const CMD_UPDATE As UShort = &HC5

    ' SQL_Latin1_General_CP1_CI_AS
    Public ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}
End Module

''' <summary>Reads whole TDS messages (one or more packets) from the client.</summary>
Public Class TdsMessageReader
    Private ReadOnly m_objStream As Stream
    Public Sub New(objStream As Stream)
        m_objStream = objStream
    End Sub

    ''' <summary>Returns False at end of stream.</summary>
    Public Function ReadMessage(ByRef bType As Byte, ByRef bReset As Boolean, ByRef arrData As Byte()) As Boolean
        Dim ms As New MemoryStream()
        Dim arrHeader(7) As Byte
        Dim bFirst As Boolean = True
        bReset = False
        Do
            If Not ReadExact(arrHeader, 8) Then Return False
            bType = arrHeader(0)
            Dim bStatus As Byte = arrHeader(1)
            If bFirst AndAlso (bStatus And &H18) <> 0 Then bReset = True
            bFirst = False
            Dim iLen As Integer = (CInt(arrHeader(2)) << 8) Or arrHeader(3)
            Dim arrBody(iLen - 9) As Byte
            If iLen > 8 AndAlso Not ReadExact(arrBody, iLen - 8) Then Return False
            ms.Write(arrBody, 0, iLen - 8)
            If (bStatus And 1) <> 0 Then Exit Do
        Loop
        arrData = ms.ToArray()
        Return True
    End Function

    Private Function ReadExact(arr As Byte(), iCount As Integer) As Boolean
        Dim iDone As Integer = 0
        While iDone < iCount
            Dim n As Integer = m_objStream.Read(arr, iDone, iCount - iDone)
            If n <= 0 Then Return False
            iDone += n
        End While
        Return True
    End Function
End Class

''' <summary>Collects response tokens and sends them as type-4 packets.</summary>
Public Class TdsWriter
    Public ReadOnly Buf As New MemoryStream()
    Public PacketSize As Integer = 4096

    Public Sub B(v As Byte)
        Buf.WriteByte(v)
    End Sub
    Public Sub Bytes(arr As Byte())
        Buf.Write(arr, 0, arr.Length)
    End Sub
    Public Sub U16(v As Integer)
        Buf.WriteByte(CByte(v And &HFF)) : Buf.WriteByte(CByte((v >> 8) And &HFF))
    End Sub
    Public Sub I32(v As Integer)
        Bytes(BitConverter.GetBytes(v))
    End Sub
    Public Sub I64(v As Long)
        Bytes(BitConverter.GetBytes(v))
    End Sub
    Public Sub BVarChar(s As String)
        If s Is Nothing Then s = ""
        B(CByte(s.Length)) : Bytes(Encoding.Unicode.GetBytes(s))
    End Sub
    Public Sub USVarChar(s As String)
        If s Is Nothing Then s = ""
        U16(s.Length) : Bytes(Encoding.Unicode.GetBytes(s))
    End Sub

    ''' <summary>Token with a USHORT length prefix, body produced by a nested writer.</summary>
    Public Sub LenToken(bToken As Byte, objBody As TdsWriter)
        B(bToken) : U16(CInt(objBody.Buf.Length)) : Bytes(objBody.Buf.ToArray())
    End Sub

    Public Sub EnvChange(bType As Byte, strNew As String, strOld As String)
        Dim w As New TdsWriter()
        w.B(bType) : w.BVarChar(strNew) : w.BVarChar(strOld)
        LenToken(&HE3, w)
    End Sub

    Public Sub EnvCollation()
        Dim w As New TdsWriter()
        w.B(7) : w.B(5) : w.Bytes(Collation) : w.B(0)
        LenToken(&HE3, w)
    End Sub

    Public Sub LoginAck()
        Dim w As New TdsWriter()
        w.B(1) : w.Bytes(New Byte() {&H74, 0, 0, 4}) : w.BVarChar("Microsoft SQL Server")
        w.Bytes(New Byte() {15, 0, 7, &HD0})
        LenToken(&HAD, w)
    End Sub

    Public Sub Message(bToken As Byte, iNumber As Integer, bClass As Byte, strText As String, Optional iLine As Integer = 1)
        Dim w As New TdsWriter()
        w.I32(iNumber) : w.B(1) : w.B(bClass) : w.USVarChar(strText)
        w.BVarChar("SqlServer") : w.BVarChar("") : w.I32(iLine)
        LenToken(bToken, w)
    End Sub

    Public Sub Done(bToken As Byte, iStatus As Integer, iCmd As Integer, lRows As Long)
        B(bToken) : U16(iStatus) : U16(iCmd) : I64(lRows)
    End Sub

    Public Sub Send(objStream As Stream)
        If Buf.Length = 0 Then Return
        Dim arr As Byte() = Buf.ToArray()
        Dim iMax As Integer = PacketSize - 8
        Dim iPos As Integer = 0
        Dim bId As Byte = 1
        Do
            Dim n As Integer = Math.Min(iMax, arr.Length - iPos)
            Dim bLast As Boolean = iPos + n >= arr.Length
            Dim pkt(n + 7) As Byte
            pkt(0) = PKT_REPLY
            pkt(1) = If(bLast, CByte(1), CByte(0))
            pkt(2) = CByte(((n + 8) >> 8) And &HFF) : pkt(3) = CByte((n + 8) And &HFF)
            pkt(6) = bId : bId = CByte((bId + 1) And &HFF)
            Array.Copy(arr, iPos, pkt, 8, n)
            objStream.Write(pkt, 0, pkt.Length)
            iPos += n
            If bLast Then Exit Do
        Loop
        objStream.Flush()
        Buf.SetLength(0)
    End Sub
End Class

''' <summary>Sequential reader over a message body.</summary>
Public Class TdsBodyReader
    Public ReadOnly Data As Byte()
    Public Pos As Integer
    Public Sub New(arr As Byte(), Optional iPos As Integer = 0)
        Data = arr : Pos = iPos
    End Sub
    Public ReadOnly Property AtEnd As Boolean
        Get
            Return Pos >= Data.Length
        End Get
    End Property
    Public Function B() As Byte
        Pos += 1 : Return Data(Pos - 1)
    End Function
    Public Function U16() As Integer
        Pos += 2 : Return Data(Pos - 2) Or (CInt(Data(Pos - 1)) << 8)
    End Function
    Public Function I32() As Integer
        Pos += 4 : Return BitConverter.ToInt32(Data, Pos - 4)
    End Function
    Public Function U32() As UInteger
        Pos += 4 : Return BitConverter.ToUInt32(Data, Pos - 4)
    End Function
    Public Function I64() As Long
        Pos += 8 : Return BitConverter.ToInt64(Data, Pos - 8)
    End Function
    Public Function Take(n As Integer) As Byte()
        Dim arr(n - 1) As Byte
        Array.Copy(Data, Pos, arr, 0, n) : Pos += n
        Return arr
    End Function
    Public Function BVarChar() As String
        Dim n As Integer = B()
        Return Encoding.Unicode.GetString(Take(n * 2))
    End Function
    ''' <summary>Partially length-prefixed value; Nothing for NULL.</summary>
    Public Function Plp() As Byte()
        Dim lTotal As Long = I64()
        If lTotal = -1 Then Return Nothing
        Dim ms As New MemoryStream()
        Do
            Dim n As Integer = I32()
            If n = 0 Then Exit Do
            ms.Write(Data, Pos, n) : Pos += n
        Loop
        Return ms.ToArray()
    End Function
End Class

''' <summary>An RPC parameter decoded into a .NET value (DBNull for NULL).</summary>
Public Class RpcParam
    Public Name As String
    Public Value As Object
End Class

Public Module TdsValues
    Private ReadOnly Latin1 As Encoding = Encoding.Latin1
    Private ReadOnly dt1900 As New DateTime(1900, 1, 1)

    ''' <summary>Reads TYPE_INFO and the value of one RPC parameter.</summary>
    Public Function ReadParamValue(r As TdsBodyReader) As Object
        Dim bType As Byte = r.B()
        Select Case bType
            Case &H26, &H68, &H6D, &H6E, &H6F, &H24 ' INTN BITN FLTN MONEYN DATETIMN GUID
                r.B()
                Dim n As Integer = r.B()
                If n = 0 Then Return DBNull.Value
                Dim arr As Byte() = r.Take(n)
                Select Case bType
                    Case &H26
                        Select Case n
                            Case 1 : Return arr(0)
                            Case 2 : Return BitConverter.ToInt16(arr, 0)
                            Case 4 : Return BitConverter.ToInt32(arr, 0)
                            Case Else : Return BitConverter.ToInt64(arr, 0)
                        End Select
                    Case &H68 : Return arr(0) <> 0
                    Case &H6D : Return If(n = 4, BitConverter.ToSingle(arr, 0), BitConverter.ToDouble(arr, 0))
                    Case &H6E
                        If n = 4 Then Return CDec(BitConverter.ToInt32(arr, 0)) / 10000D
                        Dim l As Long = (CLng(BitConverter.ToInt32(arr, 0)) << 32) Or BitConverter.ToUInt32(arr, 4)
                        Return CDec(l) / 10000D
                    Case &H6F
                        If n = 4 Then Return dt1900.AddDays(BitConverter.ToUInt16(arr, 0)).AddMinutes(BitConverter.ToUInt16(arr, 2))
                        Return FromSqlDateTime(BitConverter.ToInt32(arr, 0), BitConverter.ToUInt32(arr, 4))
                    Case Else : Return New Guid(arr)
                End Select
            Case &H6A, &H6C ' DECIMALN NUMERICN
                r.B() : r.B()
                Dim bScale As Byte = r.B()
                Dim n As Integer = r.B()
                If n = 0 Then Return DBNull.Value
                Dim bSign As Byte = r.B()
                Dim arr As Byte() = r.Take(n - 1)
                Dim arrFull(15) As Byte
                Array.Copy(arr, arrFull, Math.Min(arr.Length, 12))
                Return New Decimal(BitConverter.ToInt32(arrFull, 0), BitConverter.ToInt32(arrFull, 4), BitConverter.ToInt32(arrFull, 8), bSign = 0, bScale)
            Case &H28 ' DATE
                Dim n As Integer = r.B()
                If n = 0 Then Return DBNull.Value
                Return DateTime.MinValue.AddDays(ReadDays(r))
            Case &H29, &H2A, &H2B ' TIME DATETIME2 DATETIMEOFFSET
                Dim bScale As Byte = r.B()
                Dim n As Integer = r.B()
                If n = 0 Then Return DBNull.Value
                Dim iTimeLen As Integer = If(bScale <= 2, 3, If(bScale <= 4, 4, 5))
                Dim arrT(7) As Byte
                Array.Copy(r.Take(iTimeLen), arrT, iTimeLen)
                Dim lTicks As Long = BitConverter.ToInt64(arrT, 0) * CLng(Math.Pow(10, 7 - bScale))
                If bType = &H29 Then Return New TimeSpan(lTicks)
                Dim dt As DateTime = DateTime.MinValue.AddDays(ReadDays(r)).AddTicks(lTicks)
                If bType = &H2B Then
                    Dim iOff As Integer = r.U16()
                    Return dt.AddMinutes(CShort(iOff And &HFFFF))
                End If
                Return dt
            Case &HE7, &HEF, &HA7, &HAF ' NVARCHAR NCHAR VARCHAR CHAR
                Dim iMax As Integer = r.U16()
                r.Take(5)
                Dim arr As Byte()
                If iMax = &HFFFF Then
                    arr = r.Plp()
                Else
                    Dim n As Integer = r.U16()
                    arr = If(n = &HFFFF, Nothing, r.Take(n))
                End If
                If arr Is Nothing Then Return DBNull.Value
                Return If(bType = &HE7 OrElse bType = &HEF, Encoding.Unicode.GetString(arr), Latin1.GetString(arr))
            Case &HA5, &HAD ' VARBINARY BINARY
                Dim iMax As Integer = r.U16()
                Dim arr As Byte()
                If iMax = &HFFFF Then
                    arr = r.Plp()
                Else
                    Dim n As Integer = r.U16()
                    arr = If(n = &HFFFF, Nothing, r.Take(n))
                End If
                If arr Is Nothing Then Return DBNull.Value
                Return arr
            Case &H22, &H23, &H63 ' IMAGE TEXT NTEXT
                r.I32()
                If bType <> &H22 Then r.Take(5)
                Dim n As Integer = r.I32()
                If n = -1 Then Return DBNull.Value
                Dim arr As Byte() = r.Take(n)
                If bType = &H22 Then Return arr
                Return If(bType = &H63, Encoding.Unicode.GetString(arr), Latin1.GetString(arr))
            Case &H30 : Return r.B()
            Case &H34 : Return CShort(r.U16())
            Case &H38 : Return r.I32()
            Case &H7F : Return r.I64()
            Case &H32 : Return r.B() <> 0
            Case &H1F : Return DBNull.Value
            Case Else
                Throw New NotSupportedException("parameter type 0x" & bType.ToString("X2"))
        End Select
    End Function

    Private Function ReadDays(r As TdsBodyReader) As Integer
        Dim a As Byte() = r.Take(3)
        Return a(0) Or (CInt(a(1)) << 8) Or (CInt(a(2)) << 16)
    End Function

    Public Function FromSqlDateTime(iDays As Integer, uTicks As UInteger) As DateTime
        ' 1/300 s ticks, rounded to whole milliseconds as PostgreSQL timestamp(3) keeps them
        Dim lMs As Long = CLng(Math.Round(uTicks * 10.0R / 3.0R, MidpointRounding.AwayFromZero))
        Return dt1900.AddDays(iDays).AddMilliseconds(lMs)
    End Function

    Public Sub WriteSqlDateTime(w As TdsWriter, dt As DateTime)
        Dim iDays As Integer = CInt((dt.Date - dt1900).TotalDays)
        Dim lTicks As Long = CLng(Math.Round(dt.TimeOfDay.Ticks / 10000.0R * 0.3R, MidpointRounding.AwayFromZero))
        If lTicks >= 25920000 Then iDays += 1 : lTicks = 0
        w.I32(iDays) : w.I32(CInt(lTicks))
    End Sub
End Module
