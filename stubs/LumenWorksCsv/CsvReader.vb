' Stand-in for the outside library LumenWorks.Framework.IO (the CSV reader,
' LumenWorks.Framework.IO.Csv.CsvReader), which no package registry serves. A real CSV parser with
' the library's default settings: delimiter ',', quote '"' (a doubled quote inside quotes is one
' quote), quoted fields may span lines, lines starting with '#' and empty lines are skipped,
' unquoted fields are trimmed of spaces, and a record with fewer or more fields than the first one
' raises MalformedCsvException (MissingFieldCsvException when fields are missing).
Imports System.IO

Namespace LumenWorks.Framework.IO.Csv

    Public Class MalformedCsvException
        Inherits Exception

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Class MissingFieldCsvException
        Inherits MalformedCsvException

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    ''' <summary>Reads CSV records one at a time from a TextReader.</summary>
    Public Class CsvReader
        Implements IDisposable, IEnumerable(Of String())

        Public Const DefaultDelimiter As Char = ","c
        Public Const DefaultQuote As Char = """"c
        Public Const DefaultComment As Char = "#"c

        Private objReader As TextReader
        Private ReadOnly bHasHeaders As Boolean
        Private ReadOnly chrDelimiter As Char
        Private strHeaders As String() = New String() {}
        Private strFields As String()
        Private objFirstRecord As String()
        Private bInitialized As Boolean
        Private lngRecordIndex As Long = -1

        Public Sub New(reader As TextReader, hasHeaders As Boolean)
            Me.New(reader, hasHeaders, DefaultDelimiter)
        End Sub

        Public Sub New(reader As TextReader, hasHeaders As Boolean, delimiter As Char)
            If reader Is Nothing Then Throw New ArgumentNullException("reader")
            objReader = reader
            bHasHeaders = hasHeaders
            chrDelimiter = delimiter
        End Sub

        ''' <summary>Reads the header line (or peeks at the first record) to learn the field count.</summary>
        Private Sub EnsureInitialized()
            If bInitialized Then Return
            bInitialized = True
            Dim objRecord As String() = ParseRecord()
            If objRecord Is Nothing Then Return
            If bHasHeaders Then
                strHeaders = objRecord
            Else
                objFirstRecord = objRecord
            End If
        End Sub

        Public ReadOnly Property FieldCount As Integer
            Get
                EnsureInitialized()
                If bHasHeaders Then Return strHeaders.Length
                Return If(objFirstRecord IsNot Nothing, objFirstRecord.Length, If(strFields Is Nothing, 0, strFields.Length))
            End Get
        End Property

        Public ReadOnly Property HasHeaders As Boolean
            Get
                Return bHasHeaders
            End Get
        End Property

        Public ReadOnly Property CurrentRecordIndex As Long
            Get
                Return lngRecordIndex
            End Get
        End Property

        Public Function GetFieldHeaders() As String()
            EnsureInitialized()
            Return CType(strHeaders.Clone(), String())
        End Function

        Public Function GetFieldIndex(header As String) As Integer
            EnsureInitialized()
            For intI As Integer = 0 To strHeaders.Length - 1
                If String.Equals(strHeaders(intI), header, StringComparison.OrdinalIgnoreCase) Then Return intI
            Next
            Return -1
        End Function

        ''' <summary>Moves to the next record; False at the end of the data.</summary>
        Public Function ReadNextRecord() As Boolean
            EnsureInitialized()
            Dim objRecord As String()
            If objFirstRecord IsNot Nothing Then
                objRecord = objFirstRecord
                objFirstRecord = Nothing
            Else
                objRecord = ParseRecord()
            End If
            If objRecord Is Nothing Then
                strFields = Nothing
                Return False
            End If
            lngRecordIndex += 1
            Dim intExpected As Integer = FieldCount
            If intExpected > 0 AndAlso objRecord.Length < intExpected Then
                Throw New MissingFieldCsvException("The CSV appears to be corrupt near record '" & lngRecordIndex & "': " & objRecord.Length & " fields found, " & intExpected & " expected.")
            ElseIf intExpected > 0 AndAlso objRecord.Length > intExpected Then
                Throw New MalformedCsvException("The CSV appears to be corrupt near record '" & lngRecordIndex & "': " & objRecord.Length & " fields found, " & intExpected & " expected.")
            End If
            strFields = objRecord
            Return True
        End Function

        Default Public ReadOnly Property Item(field As Integer) As String
            Get
                If strFields Is Nothing Then Throw New InvalidOperationException("No current record.")
                If field < 0 OrElse field >= strFields.Length Then Throw New ArgumentOutOfRangeException("field")
                Return strFields(field)
            End Get
        End Property

        Default Public ReadOnly Property Item(field As String) As String
            Get
                Dim intIndex As Integer = GetFieldIndex(field)
                If intIndex < 0 Then Throw New ArgumentException("'" & field & "' field header not found.", "field")
                Return Item(intIndex)
            End Get
        End Property

        Public Sub CopyCurrentRecordTo(array As String())
            strFields.CopyTo(array, 0)
        End Sub

        ''' <summary>Parses the next record, skipping empty and comment lines; Nothing at the end.</summary>
        Private Function ParseRecord() As String()
            If objReader Is Nothing Then Return Nothing
            Dim strLine As String
            Do
                strLine = objReader.ReadLine()
                If strLine Is Nothing Then Return Nothing
            Loop While strLine.Trim().Length = 0 OrElse strLine.StartsWith(DefaultComment)

            Dim objFields As New List(Of String)
            Dim objField As New StringBuilder
            Dim bQuoted As Boolean = False
            Dim bInQuotes As Boolean = False
            Dim intPos As Integer = 0
            Do
                If intPos >= strLine.Length Then
                    If bInQuotes Then
                        Dim strNext As String = objReader.ReadLine()
                        If strNext Is Nothing Then Throw New MalformedCsvException("The CSV appears to be corrupt: a quoted field is not closed.")
                        objField.Append(vbCrLf)
                        strLine = strNext
                        intPos = 0
                        Continue Do
                    End If
                    objFields.Add(If(bQuoted, objField.ToString(), objField.ToString().Trim(" "c, ControlChars.Tab)))
                    Exit Do
                End If
                Dim chrC As Char = strLine(intPos)
                If bInQuotes Then
                    If chrC = DefaultQuote Then
                        If intPos + 1 < strLine.Length AndAlso strLine(intPos + 1) = DefaultQuote Then
                            objField.Append(DefaultQuote)
                            intPos += 1
                        Else
                            bInQuotes = False
                        End If
                    Else
                        objField.Append(chrC)
                    End If
                ElseIf chrC = chrDelimiter Then
                    objFields.Add(If(bQuoted, objField.ToString(), objField.ToString().Trim(" "c, ControlChars.Tab)))
                    objField.Clear()
                    bQuoted = False
                ElseIf chrC = DefaultQuote AndAlso objField.ToString().Trim().Length = 0 AndAlso Not bQuoted Then
                    objField.Clear()
                    bQuoted = True
                    bInQuotes = True
                ElseIf bQuoted AndAlso (chrC = " "c OrElse chrC = ControlChars.Tab) Then
                    ' spaces after a closing quote are dropped
                Else
                    objField.Append(chrC)
                End If
                intPos += 1
            Loop
            Return objFields.ToArray()
        End Function

        Public Function GetEnumerator() As IEnumerator(Of String()) Implements IEnumerable(Of String()).GetEnumerator
            Dim objRecords As New List(Of String())
            While ReadNextRecord()
                objRecords.Add(CType(strFields.Clone(), String()))
            End While
            Return objRecords.GetEnumerator()
        End Function

        Private Function GetEnumeratorUntyped() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            If objReader IsNot Nothing Then
                objReader.Dispose()
                objReader = Nothing
            End If
        End Sub
    End Class

End Namespace
