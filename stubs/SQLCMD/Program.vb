' Stands in for Microsoft's sqlcmd: SQLCMD -S server -i script [-o output] [-d db] [-U user -P password] [-Q query].
' Splits the script at GO lines and runs each batch through the SQL Server named by -S (the stand-in),
' writing messages, row counts, result rows and errors to the output file the way sqlcmd does.
' Windows paths (App_Data\x.sql) are read with '/' when the file is not found as given.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Module Program
    Private m_objOut As TextWriter

    Function Main(args As String()) As Integer
        Dim strServer As String = ".", strDb As String = "master", strUser As String = "sa", strPassword As String = ""
        Dim lstInputs As New List(Of String), strOutput As String = Nothing, strQuery As String = Nothing
        Dim bAbort As Boolean = False
        Dim i As Integer = 0
        While i < args.Length
            Dim strOpt As String = args(i)
            Dim strVal As String = If(i + 1 < args.Length, args(i + 1), "")
            Select Case strOpt
                Case "-S" : strServer = strVal : i += 1
                Case "-d" : strDb = strVal : i += 1
                Case "-U" : strUser = strVal : i += 1
                Case "-P" : strPassword = strVal : i += 1
                Case "-i" : lstInputs.Add(LocalPath(strVal)) : i += 1
                Case "-o" : strOutput = LocalPath(strVal) : i += 1
                Case "-Q", "-q" : strQuery = strVal : i += 1
                Case "-b" : bAbort = True
                Case "-E"
            End Select
            i += 1
        End While
        m_objOut = If(strOutput Is Nothing, Console.Out, New StreamWriter(strOutput, False, New UTF8Encoding(False)))
        Dim iExit As Integer = 0
        Try
            ' the stand-in takes SQL logins only (no Kerberos here): -E / no -U logs in as sa
            Dim strCs As String = "Data Source=" & strServer & ";Initial Catalog=" & strDb & ";User ID=" & strUser & ";Password=" & strPassword & ";Pooling=False;Encrypt=False"
            Using cn As New SqlConnection(strCs)
                AddHandler cn.InfoMessage, Sub(s, e) WriteMessages(e.Errors)
                cn.FireInfoMessageEventOnUserErrors = False
                cn.Open()
                Dim lstBatches As New List(Of String)
                If strQuery IsNot Nothing Then lstBatches.Add(strQuery)
                For Each strFile As String In lstInputs
                    lstBatches.AddRange(SplitBatches(File.ReadAllText(strFile)))
                Next
                For Each strBatch As String In lstBatches
                    If Not RunBatch(cn, strBatch) Then
                        iExit = 1
                        If bAbort Then Exit For
                    End If
                Next
            End Using
        Catch ex As SqlException
            WriteMessages(ex.Errors) : iExit = 1
        Catch ex As Exception
            m_objOut.WriteLine("Sqlcmd: Error: " & ex.Message) : iExit = 1
        Finally
            m_objOut.Flush()
            If strOutput IsNot Nothing Then m_objOut.Dispose()
        End Try
        Return iExit
    End Function

    Private Function LocalPath(s As String) As String
        If File.Exists(s) OrElse Not s.Contains("\"c) Then Return s
        Return s.Replace("\"c, "/"c)
    End Function

    ''' <summary>Batches end at a line holding only GO (optionally GO n).</summary>
    Private Function SplitBatches(strScript As String) As List(Of String)
        Dim lst As New List(Of String)
        Dim sb As New StringBuilder()
        For Each strLine As String In strScript.Replace(vbCrLf, vbLf).Split(ControlChars.Lf)
            Dim m As Match = Regex.Match(strLine, "^\s*GO(?:\s+(\d+))?\s*(?:--.*)?$", RegexOptions.IgnoreCase)
            If m.Success Then
                Dim n As Integer = If(m.Groups(1).Success, CInt(m.Groups(1).Value), 1)
                If sb.ToString().Trim() <> "" Then
                    For k As Integer = 1 To n
                        lst.Add(sb.ToString())
                    Next
                End If
                sb.Clear()
            Else
                sb.Append(strLine).Append(vbLf)
            End If
        Next
        If sb.ToString().Trim() <> "" Then lst.Add(sb.ToString())
        Return lst
    End Function

    Private Function RunBatch(cn As SqlConnection, strBatch As String) As Boolean
        Using cmd As New SqlCommand(strBatch, cn)
            cmd.CommandTimeout = 0
            AddHandler cmd.StatementCompleted, Sub(s, e) m_objOut.WriteLine("(" & e.RecordCount & If(e.RecordCount = 1, " row affected)", " rows affected)"))
            Try
                Using rd As SqlDataReader = cmd.ExecuteReader()
                    Do
                        If rd.FieldCount > 0 Then
                            Dim arrNames As String() = Enumerable.Range(0, rd.FieldCount).Select(Function(k) rd.GetName(k)).ToArray()
                            m_objOut.WriteLine(String.Join(" ", arrNames))
                            m_objOut.WriteLine(String.Join(" ", arrNames.Select(Function(n) New String("-"c, Math.Max(n.Length, 1)))))
                            While rd.Read()
                                m_objOut.WriteLine(String.Join(" ", Enumerable.Range(0, rd.FieldCount).Select(Function(k) If(rd.IsDBNull(k), "NULL", Convert.ToString(rd.GetValue(k), Globalization.CultureInfo.InvariantCulture)))))
                            End While
                            m_objOut.WriteLine()
                        End If
                    Loop While rd.NextResult()
                End Using
                Return True
            Catch ex As SqlException
                WriteMessages(ex.Errors)
                Return False
            End Try
        End Using
    End Function

    Private Sub WriteMessages(colErrors As SqlErrorCollection)
        For Each e As SqlError In colErrors
            If e.Class > 10 Then m_objOut.WriteLine("Msg " & e.Number & ", Level " & e.Class & ", State " & e.State & ", Server " & e.Server & ", Line " & e.LineNumber)
            m_objOut.WriteLine(e.Message)
        Next
    End Sub
End Module
