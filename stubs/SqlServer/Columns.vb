' Stands in for SQL Server's result-set typing: each result column carries the SQL Server type
' that was declared in the DDL (kept in tds.columns), or one derived from the PostgreSQL
' type, and is written in COLMETADATA / ROW format.

''' <summary>A SQL Server type as declared, e.g. "nvarchar" 255, "decimal" 18 2.</summary>
Public Class SqlType
    Public Name As String          ' lower-case T-SQL type name
    Public Length As Integer       ' characters/bytes; -1 = max
    Public Precision As Integer
    Public Scale As Integer

    Public Sub New(strName As String, Optional iLength As Integer = 0, Optional iPrecision As Integer = 0, Optional iScale As Integer = 0)
        Name = strName.ToLowerInvariant() : Length = iLength : Precision = iPrecision : Scale = iScale
    End Sub

    ''' <summary>Parses "nvarchar(255)", "decimal(18, 2)", "varbinary(max)", "int".</summary>
    Public Shared Function Parse(strText As String) As SqlType
        Dim s As String = strText.Replace("[", "").Replace("]", "").Trim()
        Dim iP As Integer = s.IndexOf("("c)
        Dim strName As String = If(iP < 0, s, s.Substring(0, iP)).Trim()
        Dim t As New SqlType(strName)
        If iP >= 0 Then
            Dim arrArgs As String() = s.Substring(iP + 1).TrimEnd(")"c).Split(","c)
            If arrArgs(0).Trim().ToLowerInvariant() = "max" Then
                t.Length = -1
            ElseIf t.Name = "decimal" OrElse t.Name = "numeric" Then
                t.Precision = CInt(arrArgs(0))
                If arrArgs.Length > 1 Then t.Scale = CInt(arrArgs(1))
            ElseIf t.Name = "datetime2" OrElse t.Name = "time" OrElse t.Name = "datetimeoffset" Then
                t.Scale = CInt(arrArgs(0))
            ElseIf t.Name = "float" Then
                t.Precision = CInt(arrArgs(0))
            Else
                t.Length = CInt(arrArgs(0))
            End If
        Else
            Select Case t.Name
                Case "decimal", "numeric" : t.Precision = 18
                Case "datetime2", "time", "datetimeoffset" : t.Scale = 7
            End Select
        End If
        Return t
    End Function

    ''' <summary>The PostgreSQL column type used to store this SQL Server type.</summary>
    Public Function PgType() As String
        Select Case Name
            Case "nvarchar", "varchar", "nchar", "char", "text", "ntext", "sysname", "xml" : Return "citext"
            Case "uniqueidentifier" : Return "uuid"
            Case "datetime", "smalldatetime" : Return "timestamp(3)"
            Case "datetime2" : Return "timestamp(" & Math.Min(Scale, 6) & ")"
            Case "datetimeoffset" : Return "timestamptz"
            Case "date" : Return "date"
            Case "time" : Return "time"
            Case "bit" : Return "boolean"
            Case "tinyint", "smallint" : Return "smallint"
            Case "int" : Return "integer"
            Case "bigint" : Return "bigint"
            Case "float" : Return If(Precision > 0 AndAlso Precision <= 24, "real", "double precision")
            Case "real" : Return "real"
            Case "money" : Return "numeric(19,4)"
            Case "smallmoney" : Return "numeric(10,4)"
            Case "decimal", "numeric" : Return "numeric(" & Precision & "," & Scale & ")"
            Case "image", "varbinary", "binary", "timestamp", "rowversion" : Return "bytea"
            Case Else : Throw New NotSupportedException("type " & Name)
        End Select
    End Function

    ''' <summary>What a PostgreSQL result type is reported as when no declaration is known.</summary>
    Public Shared Function FromPg(strPgType As String, iPrecision As Integer, iScale As Integer) As SqlType
        Select Case strPgType
            Case "uuid" : Return New SqlType("uniqueidentifier")
            Case "smallint" : Return New SqlType("smallint")
            Case "integer" : Return New SqlType("int")
            Case "bigint" : Return New SqlType("bigint")
            Case "boolean" : Return New SqlType("bit")
            Case "real" : Return New SqlType("real")
            Case "double precision" : Return New SqlType("float")
            Case "numeric" : Return New SqlType("decimal", 0, iPrecision, iScale)
            Case "timestamp without time zone", "timestamp with time zone" : Return New SqlType("datetime")
            Case "date" : Return New SqlType("date")
            Case "time without time zone" : Return New SqlType("time", 0, 0, 7)
            Case "bytea" : Return New SqlType("varbinary", -1)
            Case Else : Return New SqlType("nvarchar", -1)
        End Select
    End Function
End Class

''' <summary>One column of a result set as sent to the client.</summary>
Public Class ResultColumn
    Public Name As String
    Public Type As SqlType
    Public Nullable As Boolean = True
    Public IsIdentity As Boolean
    Public IsKey As Boolean
    Public BaseTable As String      ' declared-case table name, Nothing for expressions
    Public BaseColumn As String     ' declared-case column name

    Public Sub WriteMetadata(w As TdsWriter)
        w.I32(0)
        Dim iFlags As Integer = If(Nullable, 1, 0) Or If(BaseTable Is Nothing, 0, 8) Or If(IsIdentity, &H10, 0)
        w.U16(iFlags)
        Select Case Type.Name
            Case "uniqueidentifier" : w.B(&H24) : w.B(16)
            Case "tinyint" : w.B(&H26) : w.B(1)
            Case "smallint" : w.B(&H26) : w.B(2)
            Case "int" : w.B(&H26) : w.B(4)
            Case "bigint" : w.B(&H26) : w.B(8)
            Case "bit" : w.B(&H68) : w.B(1)
            Case "float" : w.B(&H6D) : w.B(8)
            Case "real" : w.B(&H6D) : w.B(4)
            Case "datetime", "smalldatetime" : w.B(&H6F) : w.B(8)
            Case "datetime2" : w.B(&H2A) : w.B(CByte(Type.Scale))
            Case "date" : w.B(&H28)
            Case "time" : w.B(&H29) : w.B(CByte(Type.Scale))
            Case "decimal", "numeric", "money", "smallmoney"
                w.B(&H6A) : w.B(DecimalLength()) : w.B(CByte(Precision())) : w.B(CByte(ScaleOf()))
            Case "image", "varbinary", "binary", "timestamp", "rowversion"
                w.B(&HA5) : w.U16(If(IsMax(), &HFFFF, Type.Length))
            Case Else
                w.B(&HE7) : w.U16(If(IsMax(), &HFFFF, Type.Length * 2)) : w.Bytes(Collation)
        End Select
        w.BVarChar(Name)
    End Sub

    Public Function IsMax() As Boolean
        Select Case Type.Name
            Case "image", "text", "ntext", "xml" : Return True
            Case "varbinary", "binary", "timestamp", "rowversion" : Return Type.Length <= 0 OrElse Type.Length > 8000
            Case Else : Return Type.Length <= 0 OrElse Type.Length > 4000
        End Select
    End Function

    Private Function Precision() As Integer
        Select Case Type.Name
            Case "money" : Return 19
            Case "smallmoney" : Return 10
        End Select
        Return If(Type.Precision <= 0 OrElse Type.Precision > 38, 38, Type.Precision)
    End Function
    Private Function ScaleOf() As Integer
        If Type.Name.EndsWith("money") Then Return 4
        Return Type.Scale
    End Function
    Private Function DecimalLength() As Byte
        Dim p As Integer = Precision()
        Return If(p <= 9, CByte(5), If(p <= 19, CByte(9), If(p <= 28, CByte(13), CByte(17))))
    End Function

    Public Sub WriteValue(w As TdsWriter, v As Object)
        Dim bNull As Boolean = v Is Nothing OrElse TypeOf v Is DBNull
        Select Case Type.Name
            Case "uniqueidentifier"
                If bNull Then w.B(0) : Return
                w.B(16)
                w.Bytes(If(TypeOf v Is Guid, DirectCast(v, Guid), Guid.Parse(v.ToString())).ToByteArray())
            Case "tinyint" : If bNull Then w.B(0) Else w.B(1) : w.B(CByte(Convert.ToInt32(v)))
            Case "smallint" : If bNull Then w.B(0) Else w.B(2) : w.U16(Convert.ToInt16(v))
            Case "int" : If bNull Then w.B(0) Else w.B(4) : w.I32(Convert.ToInt32(v))
            Case "bigint" : If bNull Then w.B(0) Else w.B(8) : w.I64(Convert.ToInt64(v))
            Case "bit" : If bNull Then w.B(0) Else w.B(1) : w.B(If(Convert.ToBoolean(v), CByte(1), CByte(0)))
            Case "float" : If bNull Then w.B(0) Else w.B(8) : w.Bytes(BitConverter.GetBytes(Convert.ToDouble(v)))
            Case "real" : If bNull Then w.B(0) Else w.B(4) : w.Bytes(BitConverter.GetBytes(Convert.ToSingle(v)))
            Case "datetime", "smalldatetime"
                If bNull Then w.B(0) : Return
                w.B(8) : WriteSqlDateTime(w, ToDate(v))
            Case "date"
                If bNull Then w.B(0) : Return
                w.B(3) : WriteDays(w, ToDate(v))
            Case "datetime2"
                If bNull Then w.B(0) : Return
                Dim dt As DateTime = ToDate(v)
                Dim iLen As Integer = TimeLength(Type.Scale)
                w.B(CByte(iLen + 3)) : WriteTime(w, dt.TimeOfDay, Type.Scale, iLen) : WriteDays(w, dt)
            Case "time"
                If bNull Then w.B(0) : Return
                Dim iLen As Integer = TimeLength(Type.Scale)
                w.B(CByte(iLen)) : WriteTime(w, If(TypeOf v Is TimeOnly, DirectCast(v, TimeOnly).ToTimeSpan(), DirectCast(v, TimeSpan)), Type.Scale, iLen)
            Case "decimal", "numeric", "money", "smallmoney"
                If bNull Then w.B(0) : Return
                Dim d As Decimal = Math.Round(Convert.ToDecimal(v), ScaleOf(), MidpointRounding.AwayFromZero)
                Dim dScaled As Decimal = Decimal.Truncate(Math.Abs(d) * CDec(Math.Pow(10, ScaleOf())))
                Dim arrBits As Integer() = Decimal.GetBits(dScaled)
                Dim iLen As Integer = DecimalLength()
                w.B(CByte(iLen)) : w.B(If(d < 0, CByte(0), CByte(1)))
                For i As Integer = 0 To (iLen - 1) \ 4 - 1
                    w.I32(If(i < 3, arrBits(i), 0))
                Next
            Case "image", "varbinary", "binary", "timestamp", "rowversion"
                Dim arr As Byte() = If(bNull, Nothing, DirectCast(v, Byte()))
                WriteBytes(w, arr)
            Case Else
                Dim arr As Byte() = If(bNull, Nothing, Encoding.Unicode.GetBytes(ToText(v)))
                WriteBytes(w, arr)
        End Select
    End Sub

    Private Sub WriteBytes(w As TdsWriter, arr As Byte())
        If IsMax() Then
            If arr Is Nothing Then w.I64(-1) : Return
            w.I64(arr.Length)
            If arr.Length > 0 Then w.I32(arr.Length) : w.Bytes(arr)
            w.I32(0)
        Else
            If arr Is Nothing Then w.U16(&HFFFF) : Return
            w.U16(arr.Length) : w.Bytes(arr)
        End If
    End Sub

    Private Shared Function ToText(v As Object) As String
        If TypeOf v Is Boolean Then Return If(CBool(v), "1", "0")
        If TypeOf v Is DateTime Then Return DirectCast(v, DateTime).ToString("yyyy-MM-dd HH:mm:ss.fff")
        If TypeOf v Is Guid Then Return v.ToString().ToUpperInvariant()
        If TypeOf v Is IFormattable Then Return DirectCast(v, IFormattable).ToString(Nothing, Globalization.CultureInfo.InvariantCulture)
        Return v.ToString()
    End Function

    Private Shared Function ToDate(v As Object) As DateTime
        If TypeOf v Is DateTimeOffset Then Return DirectCast(v, DateTimeOffset).DateTime
        If TypeOf v Is DateOnly Then Return DirectCast(v, DateOnly).ToDateTime(TimeOnly.MinValue)
        Return Convert.ToDateTime(v)
    End Function

    Private Shared Function TimeLength(iScale As Integer) As Integer
        Return If(iScale <= 2, 3, If(iScale <= 4, 4, 5))
    End Function
    Private Shared Sub WriteTime(w As TdsWriter, ts As TimeSpan, iScale As Integer, iLen As Integer)
        Dim l As Long = ts.Ticks \ CLng(Math.Pow(10, 7 - iScale))
        Dim arr As Byte() = BitConverter.GetBytes(l)
        w.Buf.Write(arr, 0, iLen)
    End Sub
    Private Shared Sub WriteDays(w As TdsWriter, dt As DateTime)
        Dim iDays As Integer = CInt((dt.Date - DateTime.MinValue).TotalDays)
        w.B(CByte(iDays And &HFF)) : w.B(CByte((iDays >> 8) And &HFF)) : w.B(CByte((iDays >> 16) And &HFF))
    End Sub
End Class
