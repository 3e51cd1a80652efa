' Stands in for one SQL Server client session: PRELOGIN, LOGIN7, SQL batches, RPC sp_executesql,
' the pooled-connection reset, FMTONLY/NO_BROWSETABLE browse metadata, USE and CREATE DATABASE;
' each statement runs on PostgreSQL after rewriting.
Imports System.Data
Imports System.Net.Sockets
Imports NpgsqlTypes

Public Class Session
    Private ReadOnly m_objClient As TcpClient
    Private ReadOnly m_objStream As NetworkStream
    Private ReadOnly m_objOut As New TdsWriter()
    Private m_strLoginDb As String = "master"
    Private m_strDb As String = "master"
    Private m_objPg As NpgsqlConnection
    Private m_bFmtOnly As Boolean
    Private m_bBrowse As Boolean
    Private ReadOnly m_iId As Integer

    Private Shared s_iNext As Integer

    Public Sub New(objClient As TcpClient)
        m_objClient = objClient
        m_objStream = objClient.GetStream()
        m_iId = Threading.Interlocked.Increment(s_iNext)
    End Sub

    Public Sub Run()
        Try
            Dim objReader As New TdsMessageReader(m_objStream)
            Dim bType As Byte, bReset As Boolean, arr As Byte() = Nothing
            While objReader.ReadMessage(bType, bReset, arr)
                If bReset Then ResetSession()
                Select Case bType
                    Case PKT_PRELOGIN : Prelogin()
                    Case PKT_LOGIN7 : If Not Login(arr) Then Exit While
                    Case PKT_SQLBATCH : Batch(Encoding.Unicode.GetString(arr, SkipHeaders(arr), arr.Length - SkipHeaders(arr)), Nothing, False)
                    Case PKT_RPC : Rpc(arr)
                    Case PKT_TRANSMGR : TransMgr(arr)
                    Case PKT_ATTENTION : m_objOut.Done(&HFD, &H20, 0, 0)
                    Case Else : Log("unsupported packet type " & bType) : Exit While
                End Select
                m_objOut.Send(m_objStream)
            End While
        Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is SocketException
        Catch ex As Exception
            Log("session ended: " & ex.ToString())
        Finally
            If m_objPg IsNot Nothing Then m_objPg.Dispose()
            m_objClient.Close()
        End Try
    End Sub

    Private Sub Log(s As String)
        Program.Log("[" & m_iId & "] " & s)
    End Sub

    Private Shared Function SkipHeaders(arr As Byte()) As Integer
        If arr.Length < 4 Then Return 0
        Dim n As Integer = BitConverter.ToInt32(arr, 0)
        Return If(n >= 4 AndAlso n <= arr.Length AndAlso n < 1000, n, 0)
    End Function

#Region "Login"
    Private Sub Prelogin()
        ' VERSION, ENCRYPTION (2 = not supported), INSTOPT, THREADID, MARS
        Dim arrData As Byte()() = {New Byte() {15, 0, 7, &HD0, 0, 0}, New Byte() {2}, New Byte() {0}, New Byte() {}, New Byte() {0}}
        Dim iOffset As Integer = arrData.Length * 5 + 1
        For i As Integer = 0 To arrData.Length - 1
            m_objOut.B(CByte(i)) : m_objOut.B(CByte(iOffset >> 8)) : m_objOut.B(CByte(iOffset And &HFF))
            m_objOut.B(0) : m_objOut.B(CByte(arrData(i).Length))
            iOffset += arrData(i).Length
        Next
        m_objOut.B(&HFF)
        For Each a As Byte() In arrData
            m_objOut.Bytes(a)
        Next
    End Sub

    Private Function Login(arr As Byte()) As Boolean
        Dim r As New TdsBodyReader(arr)
        Dim iPacketSize As Integer = BitConverter.ToInt32(arr, 8)
        Dim bIntegrated As Boolean = (arr(25) And &H80) <> 0
        Dim Field = Function(iAt As Integer) Encoding.Unicode.GetString(arr, BitConverter.ToUInt16(arr, iAt), BitConverter.ToUInt16(arr, iAt + 2) * 2)
        Dim strUser As String = Field(40)
        Dim strApp As String = Field(48)
        Dim strDb As String = Field(68)
        Log("login user='" & strUser & "' app='" & strApp & "' db='" & strDb & "' integrated=" & bIntegrated)
        If strDb = "" Then strDb = "master"
        Try
            If Not Catalog.Exists(strDb) Then
                m_objOut.Message(&HAA, 4060, 11, "Cannot open database """ & strDb & """ requested by the login. The login failed.")
                m_objOut.Done(&HFD, DONE_ERROR, 0, 0)
                m_objOut.Send(m_objStream)
                Return False
            End If
            m_objPg = Catalog.Open(strDb)
        Catch ex As Exception
            Log(ex.Message)
            m_objOut.Message(&HAA, 18456, 14, "Login failed for user '" & strUser & "'. " & ex.Message)
            m_objOut.Done(&HFD, DONE_ERROR, 0, 0)
            m_objOut.Send(m_objStream)
            Return False
        End Try
        m_strLoginDb = strDb : m_strDb = strDb
        If iPacketSize < 512 OrElse iPacketSize > 32767 Then iPacketSize = 4096
        m_objOut.EnvChange(1, strDb, "master")
        m_objOut.Message(&HAB, 5701, 0, "Changed database context to '" & strDb & "'.")
        m_objOut.EnvCollation()
        m_objOut.EnvChange(2, "us_english", "")
        m_objOut.EnvChange(4, iPacketSize.ToString(), "4096")
        m_objOut.LoginAck()
        m_objOut.Done(&HFD, DONE_FINAL, 0, 0)
        m_objOut.Send(m_objStream)
        m_objOut.PacketSize = iPacketSize
        Return True
    End Function

    Private Sub ResetSession()
        m_bFmtOnly = False : m_bBrowse = False
        If Not String.Equals(m_strDb, m_strLoginDb, StringComparison.OrdinalIgnoreCase) Then UseDatabase(m_strLoginDb, False)
    End Sub

    Private Sub UseDatabase(strDb As String, bTell As Boolean)
        If Not Catalog.Exists(strDb) Then Throw New TdsException(911, "Database '" & strDb & "' does not exist. Make sure that the name is entered correctly.")
        Dim cn As NpgsqlConnection = Catalog.Open(strDb)
        If m_objPg IsNot Nothing Then m_objPg.Dispose()
        m_objPg = cn
        Dim strOld As String = m_strDb
        m_strDb = strDb
        m_objOut.EnvChange(1, strDb, strOld)
        If bTell Then m_objOut.Message(&HAB, 5701, 0, "Changed database context to '" & strDb & "'.")
    End Sub

    Private Sub TransMgr(arr As Byte())
        Dim r As New TdsBodyReader(arr, SkipHeaders(arr))
        Dim iReq As Integer = r.U16()
        Dim w As New TdsWriter()
        Select Case iReq
            Case 5
                Run("BEGIN")
                w.B(8) : w.B(8) : w.I64(m_iId) : w.B(0)
            Case 7, 8
                Run(If(iReq = 7, "COMMIT", "ROLLBACK"))
                w.B(CByte(If(iReq = 7, 9, 10))) : w.B(0) : w.B(8) : w.I64(m_iId)
        End Select
        m_objOut.LenToken(&HE3, w)
        m_objOut.Done(&HFD, DONE_FINAL, 0, 0)
    End Sub

    Private Sub Run(strSql As String)
        Using cmd As New NpgsqlCommand(strSql, m_objPg)
            cmd.ExecuteNonQuery()
        End Using
    End Sub
#End Region

#Region "Batches and RPC"
    Private Sub Rpc(arr As Byte())
        Dim r As New TdsBodyReader(arr, SkipHeaders(arr))
        Dim iNameLen As Integer = r.U16()
        Dim strProc As String
        If iNameLen = &HFFFF Then
            Dim iProc As Integer = r.U16()
            strProc = If(iProc = 10, "sp_executesql", "#" & iProc)
        Else
            strProc = Encoding.Unicode.GetString(r.Take(iNameLen * 2))
        End If
        r.U16()
        Dim lst As New List(Of RpcParam)
        While Not r.AtEnd
            Dim p As New RpcParam With {.Name = r.BVarChar()}
            r.B()
            p.Value = ReadParamValue(r)
            lst.Add(p)
        End While
        If Not strProc.EndsWith("sp_executesql", StringComparison.OrdinalIgnoreCase) Then
            m_objOut.Message(&HAA, 2812, 16, "Could not find stored procedure '" & strProc & "'.")
            m_objOut.Done(&HFE, DONE_ERROR, 0, 0)
            Return
        End If
        Dim colParams As New Dictionary(Of String, Object)
        For i As Integer = 2 To lst.Count - 1
            colParams(lst(i).Name.ToLowerInvariant()) = lst(i).Value
        Next
        Batch(CStr(lst(0).Value), colParams, True)
    End Sub

    ''' <summary>Runs the statements of a batch (or of sp_executesql) and answers with tokens.</summary>
    Private Sub Batch(strSql As String, colParams As Dictionary(Of String, Object), bRpc As Boolean)
        Log("batch: " & strSql.Replace(vbCr, " ").Replace(vbLf, " "))
        Dim bDone As Byte = If(bRpc, CByte(&HFF), CByte(&HFD))
        Dim lstSt As List(Of Statement)
        Try
            lstSt = Rewriter.Split(strSql)
        Catch ex As Exception
            SendError(ex, If(bRpc, CByte(&HFE), CByte(&HFD))) : Return
        End Try
        For i As Integer = 0 To lstSt.Count - 1
            Try
                Execute(lstSt(i), colParams, bDone, If(bRpc OrElse i < lstSt.Count - 1, DONE_MORE, DONE_FINAL))
            Catch ex As Exception
                SendError(ex, If(bRpc, CByte(&HFE), CByte(&HFD)))
                Return
            End Try
        Next
        If bRpc Then
            m_objOut.Done(&HFE, DONE_FINAL, 0, 0)
        ElseIf lstSt.Count = 0 Then
            m_objOut.Done(&HFD, DONE_FINAL, 0, 0)
        End If
    End Sub

    Private Sub SendError(ex As Exception, bDone As Byte)
        Dim iNumber As Integer = 50000
        Dim strText As String = ex.Message
        Dim pg As PostgresException = TryCast(ex, PostgresException)
        If pg IsNot Nothing Then
            strText = pg.MessageText
            Select Case pg.SqlState
                Case "23505" : iNumber = 2627 : strText = "Violation of PRIMARY KEY constraint '" & pg.ConstraintName & "'. Cannot insert duplicate key in object '" & pg.TableName & "'. " & pg.Detail
                Case "42P01" : iNumber = 208 : strText = "Invalid object name: " & strText
                Case "42703" : iNumber = 207 : strText = "Invalid column name: " & strText
                Case "42601" : iNumber = 102 : strText = "Incorrect syntax: " & strText
                Case "42P04" : iNumber = 1801
                Case "42P07" : iNumber = 2714 : strText = "There is already an object named in the database: " & strText
                Case "3D000" : iNumber = 911
                Case "23502" : iNumber = 515
                Case "22P02", "22007", "22008" : iNumber = 241 : strText = "Conversion failed: " & strText
            End Select
        ElseIf TypeOf ex Is TdsException Then
            iNumber = DirectCast(ex, TdsException).Number
        End If
        Log("error " & iNumber & ": " & strText & If(pg IsNot Nothing OrElse TypeOf ex Is TdsException, "", " " & ex.ToString()))
        m_objOut.Message(&HAA, iNumber, 16, strText)
        m_objOut.Done(bDone, DONE_ERROR, 0, 0)
    End Sub

    ''' <summary>Runs one statement and writes its result and DONE token.</summary>
    Private Sub Execute(st As Statement, colParams As Dictionary(Of String, Object), bDone As Byte, iMore As UShort)
        If Rewriter.IsSessionSet(st) Then
            Dim strOpt As String = st.Word(1)
            Dim bOn As Boolean = st.Word(2) = "ON"
            Select Case strOpt
                Case "FMTONLY" : m_bFmtOnly = bOn
                Case "NO_BROWSETABLE" : m_bBrowse = bOn
                Case "DATEFORMAT" : Run("SET DateStyle = 'ISO, " & If(st.Word(2).StartsWith("D"), "DMY", If(st.Word(2).StartsWith("Y"), "YMD", "MDY")) & "'")
            End Select
            m_objOut.Done(bDone, iMore, 0, 0)
            Return
        End If
        Select Case st.Verb
            Case "USE"
                UseDatabase(Rewriter.ObjectName(st, 1), True)
                m_objOut.Done(bDone, iMore, 0, 0) : Return
            Case "GO"
                m_objOut.Done(bDone, iMore, 0, 0) : Return
            Case "PRINT"
                m_objOut.Message(&HAB, 0, 0, ScalarText(st.Toks.Skip(1).ToList(), colParams))
                m_objOut.Done(bDone, iMore, 0, 0) : Return
            Case "IF"
                If RunIf(st, colParams, bDone) Then Return
                m_objOut.Done(bDone, iMore, 0, 0) : Return
            Case "BEGIN", "COMMIT", "ROLLBACK"
                If st.Word(1).StartsWith("TRAN") OrElse st.Toks.Count = 1 OrElse st.Verb <> "BEGIN" Then
                    Run(If(st.Verb = "BEGIN", "BEGIN", st.Verb))
                    m_objOut.Done(bDone, iMore, 0, 0) : Return
                End If
            Case "CREATE", "DROP", "ALTER"
                If DataDefinition(st) Then m_objOut.Done(bDone, iMore, 0, 0) : Return
            Case "DECLARE", "EXEC", "EXECUTE"
                Throw New TdsException(50000, st.Verb & " is not supported by the SQL Server stand-in.")
        End Select
        Dim colNumbers As New Dictionary(Of String, Integer)
        Dim lstValues As New List(Of Object)
        If colParams IsNot Nothing Then
            For Each t As Tok In st.Toks
                Dim strKey As String = t.Text.ToLowerInvariant()
                If t.Kind = TokKind.Param AndAlso colParams.ContainsKey(strKey) AndAlso Not colNumbers.ContainsKey(strKey) Then
                    lstValues.Add(colParams(strKey)) : colNumbers(strKey) = lstValues.Count
                End If
            Next
        End If
        Dim strPg As String = Rewriter.Translate(KeyOrder(st), colNumbers)
        RunQuery(st, strPg, lstValues, bDone, iMore)
    End Sub

    Private Shared ReadOnly s_colAggregates As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
        "COUNT", "COUNT_BIG", "SUM", "MAX", "MIN", "AVG", "STDEV", "STDEVP", "VAR", "VARP", "STRING_AGG", "CHECKSUM_AGG", "GROUPING"}

    ''' <summary>SQL Server reads a plain SELECT from one table (no ORDER BY, GROUP BY, aggregate, DISTINCT, UNION, JOIN)
    ''' in clustered-index order, which is the primary key's: the same statement with ORDER BY the key.</summary>
    Private Function KeyOrder(st As Statement) As Statement
        If Not st.Toks(0).IsWord("SELECT") Then Return st
        Dim iDepth As Integer = 0, iFrom As Integer = -1
        Dim colSub As New Stack(Of Boolean)   ' per open '(': does a subquery start there
        For i As Integer = 1 To st.Toks.Count - 1
            Dim t As Tok = st.Toks(i)
            If t.IsOp("(") Then
                If Not colSub.Contains(True) AndAlso s_colAggregates.Contains(st.Toks(i - 1).Text) Then Return st
                colSub.Push(i + 1 < st.Toks.Count AndAlso st.Toks(i + 1).IsWord("SELECT"))
                iDepth += 1
            ElseIf t.IsOp(")") Then
                If colSub.Count > 0 Then colSub.Pop()
                iDepth -= 1
            ElseIf iDepth = 0 Then
                If t.IsWord("ORDER", "GROUP", "HAVING", "UNION", "EXCEPT", "INTERSECT", "DISTINCT", "JOIN", "INTO", "FOR", "OPTION", "OVER", "PERCENT", "TIES", "APPLY", "PIVOT", "COMPUTE") Then Return st
                If t.IsWord("FROM") Then
                    If iFrom >= 0 Then Return st
                    iFrom = i
                End If
                If iFrom >= 0 AndAlso t.IsOp(",") Then Return st
            End If
        Next
        If iFrom < 0 OrElse iFrom + 1 >= st.Toks.Count OrElse st.Toks(iFrom + 1).Ident Is Nothing Then Return st
        Dim j As Integer = iFrom + 1
        While j + 2 < st.Toks.Count AndAlso st.Toks(j + 1).IsOp(".") AndAlso st.Toks(j + 2).Ident IsNot Nothing
            j += 2
        End While
        Dim strTable As String = st.Toks(j).Text, strQualifier As String = strTable
        Dim k As Integer = j + 1
        If k < st.Toks.Count AndAlso st.Toks(k).IsWord("AS") Then k += 1
        If k < st.Toks.Count AndAlso st.Toks(k).Ident IsNot Nothing AndAlso Not st.Toks(k).IsWord("WHERE") Then strQualifier = st.Toks(k).Text : k += 1
        If k < st.Toks.Count AndAlso Not st.Toks(k).IsWord("WHERE") Then Return st
        Dim lstKey As List(Of String()) = Catalog.KeyColumns(m_objPg, strTable)
        If lstKey.Count = 0 Then Return st
        Dim lst As New List(Of Tok)(st.Toks) From {New Tok(TokKind.Word, "ORDER"), New Tok(TokKind.Word, "BY")}
        For Each arrCol As String() In lstKey
            If lst.Count > st.Toks.Count + 2 Then lst.Add(New Tok(TokKind.Op, ","))
            If arrCol(1) = "uuid" Then lst.Add(New Tok(TokKind.Word, "tds_guid_key")) : lst.Add(New Tok(TokKind.Op, "("))
            lst.Add(New Tok(TokKind.QIdent, strQualifier)) : lst.Add(New Tok(TokKind.Op, ".")) : lst.Add(New Tok(TokKind.QIdent, arrCol(0)))
            If arrCol(1) = "uuid" Then lst.Add(New Tok(TokKind.Op, ")"))
        Next
        Return New Statement With {.Toks = lst}
    End Function

    ''' <summary>DDL with T-SQL shapes; False = let the generic path translate it.</summary>
    Private Function DataDefinition(st As Statement) As Boolean
        Dim strWhat As String = st.Word(1)
        If st.Verb = "CREATE" AndAlso strWhat = "DATABASE" Then
            Dim strDb As String = Rewriter.ObjectName(st, 2)
            If Catalog.Exists(strDb) Then Throw New TdsException(1801, "Database '" & strDb & "' already exists. Choose a different database name.")
            Catalog.CreateDatabase(strDb)
            Return True
        End If
        If st.Verb = "DROP" AndAlso strWhat = "DATABASE" Then
            Dim strDb As String = Rewriter.ObjectName(st, If(st.Word(2) = "IF", 4, 2))
            If st.Word(2) = "IF" AndAlso Not Catalog.Exists(strDb) Then Return True
            If String.Equals(Catalog.PgName(strDb), Catalog.PgName(m_strDb)) Then UseDatabase("master", False)
            Catalog.DropDatabase(strDb)
            Return True
        End If
        If st.Verb = "CREATE" AndAlso strWhat = "TABLE" Then
            Dim strTable As String = Nothing
            Dim lst As New List(Of Rewriter.DeclaredColumn)
            Run(Rewriter.TranslateCreateTable(st, strTable, lst))
            Catalog.Record(m_objPg, strTable, lst)
            Return True
        End If
        If st.Verb = "CREATE" AndAlso strWhat = "VIEW" Then
            Dim strView As String = Nothing
            Run(Rewriter.TranslateCreateView(st, strView))
            ' keep the case the view's text gives its columns
            Dim dicSpell As Dictionary(Of String, String) = Rewriter.Spellings(st)
            Dim lstCols As New List(Of Rewriter.DeclaredColumn)
            Using cmd As New NpgsqlCommand("SELECT attname::text FROM pg_attribute WHERE attrelid = to_regclass($1) AND attnum > 0 ORDER BY attnum", m_objPg)
                cmd.Parameters.Add(New NpgsqlParameter With {.Value = "dbo." & Rewriter.QuoteName(strView)})
                Using rd As NpgsqlDataReader = cmd.ExecuteReader()
                    While rd.Read()
                        Dim strName As String = rd.GetString(0)
                        lstCols.Add(New Rewriter.DeclaredColumn With {.Name = If(dicSpell.ContainsKey(strName), dicSpell(strName), strName), .TypeText = ""})
                    End While
                End Using
            End Using
            Catalog.Record(m_objPg, strView, lstCols)
            Return True
        End If
        If st.Verb = "CREATE" AndAlso strWhat = "FUNCTION" Then
            Run(Rewriter.TranslateCreateFunction(st))
            Return True
        End If
        If st.Verb = "ALTER" AndAlso strWhat = "TABLE" AndAlso st.Toks.Any(Function(t) t.IsWord("FOREIGN") OrElse t.IsWord("CHECK") OrElse t.IsWord("NOCHECK")) Then
            Return True ' foreign keys are not kept: the application writes empty GUIDs into them
        End If
        Catalog.Forget()
        Return False
    End Function

    ''' <summary>IF [NOT] EXISTS (...) / IF condition statement: True when the body wrote its own DONE.</summary>
    Private Function RunIf(st As Statement, colParams As Dictionary(Of String, Object), bDone As Byte) As Boolean
        Dim iDepth As Integer = 0, iBody As Integer = -1
        For i As Integer = 1 To st.Toks.Count - 1
            If st.Toks(i).IsOp("(") Then iDepth += 1
            If st.Toks(i).IsOp(")") Then iDepth -= 1
            If iDepth = 0 AndAlso i > 1 AndAlso st.Toks(i).IsWord("SELECT", "INSERT", "UPDATE", "DELETE", "SET", "CREATE", "ALTER", "DROP", "PRINT", "BEGIN", "USE") Then iBody = i : Exit For
        Next
        Dim strCond As String = Rewriter.Translate(New Statement With {.Toks = st.Toks.Skip(1).Take(iBody - 1).ToList()}, Nothing)
        Dim bTrue As Boolean
        Using cmd As New NpgsqlCommand("SELECT CASE WHEN " & strCond & " THEN 1 ELSE 0 END", m_objPg)
            bTrue = CInt(cmd.ExecuteScalar()) = 1
        End Using
        If Not bTrue Then Return False
        Dim lstBody As List(Of Tok) = st.Toks.Skip(iBody).ToList()
        If lstBody(0).IsWord("BEGIN") AndAlso lstBody(lstBody.Count - 1).IsWord("END") Then lstBody = lstBody.Skip(1).Take(lstBody.Count - 2).ToList()
        For Each stBody As Statement In Rewriter.Split(Rewriter.ToText(lstBody))
            Execute(stBody, colParams, bDone, DONE_MORE)
        Next
        Return False
    End Function

    Private Function ScalarText(lst As List(Of Tok), colParams As Dictionary(Of String, Object)) As String
        Using cmd As New NpgsqlCommand("SELECT CAST(" & Rewriter.Translate(New Statement With {.Toks = lst}, Nothing) & " AS text)", m_objPg)
            Return CStr(cmd.ExecuteScalar())
        End Using
    End Function
#End Region

#Region "Results"
    Private Sub RunQuery(st As Statement, strPg As String, lstValues As List(Of Object), bDone As Byte, iMore As UShort)
        Log("  pg: " & strPg)
        Dim iCmd As Integer
        Select Case st.Verb
            Case "SELECT" : iCmd = CMD_SELECT
            Case "INSERT" : iCmd = CMD_INSERT
            Case "UPDATE" : iCmd = CMD_UPDATE
            Case "DELETE" : iCmd = CMD_DELETE
        End Select
        Using cmd As New NpgsqlCommand(strPg, m_objPg)
            For Each v As Object In lstValues
                cmd.Parameters.Add(ToPgParameter(v))
            Next
            Dim colSchema As System.Collections.ObjectModel.ReadOnlyCollection(Of Schema.NpgsqlDbColumn) = Nothing
            Dim lstRows As New List(Of Object())
            Dim lAffected As Long
            Dim eBehaviour As CommandBehavior = If(m_bFmtOnly AndAlso iCmd = CMD_SELECT, CommandBehavior.SchemaOnly, CommandBehavior.Default)
            Using rd As NpgsqlDataReader = cmd.ExecuteReader(eBehaviour)
                If rd.FieldCount > 0 Then
                    colSchema = rd.GetColumnSchema()
                    While rd.Read()
                        Dim arr(rd.FieldCount - 1) As Object
                        For i As Integer = 0 To rd.FieldCount - 1
                            arr(i) = If(rd.IsDBNull(i), DBNull.Value, ReadValue(rd, i))
                        Next
                        lstRows.Add(arr)
                    End While
                End If
                rd.Close()
                lAffected = rd.RecordsAffected
            End Using
            If colSchema Is Nothing Then
                If st.Verb = "CREATE" OrElse st.Verb = "DROP" OrElse st.Verb = "ALTER" Then Catalog.Forget()
                m_objOut.Done(bDone, iMore Or If(iCmd <> 0 AndAlso lAffected >= 0, DONE_COUNT, 0US), iCmd, Math.Max(lAffected, 0))
                Return
            End If
            SendRows(st, colSchema, lstRows)
            m_objOut.Done(bDone, iMore Or If(m_bFmtOnly, 0US, DONE_COUNT), CMD_SELECT, If(m_bFmtOnly, 0, lstRows.Count))
        End Using
    End Sub

    Private Shared Function ReadValue(rd As NpgsqlDataReader, i As Integer) As Object
        Try
            Return rd.GetValue(i)
        Catch ex As InvalidCastException
            Return rd.GetFieldValue(Of String)(i)
        End Try
    End Function

    ''' <summary>Every value goes as an untyped literal so that PostgreSQL infers the type from where it is used.</summary>
    Private Shared Function ToPgParameter(v As Object) As NpgsqlParameter
        If TypeOf v Is Byte() Then Return New NpgsqlParameter With {.Value = v, .NpgsqlDbType = NpgsqlDbType.Bytea}
        Dim s As Object
        If v Is Nothing OrElse TypeOf v Is DBNull Then
            s = DBNull.Value
        ElseIf TypeOf v Is Boolean Then
            s = If(CBool(v), "1", "0")
        ElseIf TypeOf v Is DateTime Then
            s = DirectCast(v, DateTime).ToString("yyyy-MM-dd HH:mm:ss.fffffff", Globalization.CultureInfo.InvariantCulture)
        ElseIf TypeOf v Is Double Then
            s = DirectCast(v, Double).ToString("R", Globalization.CultureInfo.InvariantCulture)
        ElseIf TypeOf v Is IFormattable Then
            s = DirectCast(v, IFormattable).ToString(Nothing, Globalization.CultureInfo.InvariantCulture)
        Else
            s = v.ToString()
        End If
        Return New NpgsqlParameter With {.Value = s, .NpgsqlDbType = NpgsqlDbType.Unknown}
    End Function

    Private Sub SendRows(st As Statement, colSchema As System.Collections.ObjectModel.ReadOnlyCollection(Of Schema.NpgsqlDbColumn), lstRows As List(Of Object()))
        Dim dicSpell As Dictionary(Of String, String) = Rewriter.Spellings(st)
        Dim bStar As Boolean = st.Toks.Any(Function(t) t.IsOp("*"))
        Dim lstCols As New List(Of ResultColumn)
        Dim lstTables As New List(Of String)
        For i As Integer = 0 To colSchema.Count - 1
            Dim d As Schema.NpgsqlDbColumn = colSchema(i)
            Dim col As New ResultColumn With {.Name = d.ColumnName}
            If col.Name = "?column?" Then col.Name = ""
            Dim objBase As ColumnInfo = Nothing
            If d.TableOID <> 0 AndAlso d.ColumnAttributeNumber.HasValue Then
                Dim objTable As TableInfo = Catalog.Table(m_objPg, d.TableOID)
                If objTable.Columns.TryGetValue(d.ColumnAttributeNumber.Value, objBase) Then
                    col.BaseTable = objTable.Name : col.BaseColumn = objBase.Name
                    col.IsKey = objBase.IsKey : col.IsIdentity = objBase.IsIdentity : col.Nullable = Not objBase.NotNull
                End If
            End If
            Dim strSpelled As String = Nothing
            If objBase IsNot Nothing AndAlso String.Equals(col.Name, objBase.Name, StringComparison.OrdinalIgnoreCase) AndAlso (bStar OrElse Not dicSpell.ContainsKey(col.Name)) Then
                col.Name = objBase.Name
            ElseIf dicSpell.TryGetValue(col.Name, strSpelled) Then
                col.Name = strSpelled
            End If
            If objBase IsNot Nothing AndAlso objBase.Type IsNot Nothing Then
                col.Type = objBase.Type
            Else
                Dim strPgType As String = d.DataTypeName
                col.Type = SqlType.FromPg(strPgType, d.NumericPrecision.GetValueOrDefault(), d.NumericScale.GetValueOrDefault())
                If col.Type.Name = "decimal" AndAlso (col.Type.Precision <= 0 OrElse d.NumericPrecision Is Nothing) Then
                    col.Type.Precision = 38
                    Dim iCol As Integer = i
                    col.Type.Scale = lstRows.Select(Function(r) If(TypeOf r(iCol) Is Decimal, (Decimal.GetBits(CDec(r(iCol)))(3) >> 16) And &HFF, 0)).DefaultIfEmpty(0).Max()
                End If
            End If
            lstCols.Add(col)
            If col.BaseTable IsNot Nothing AndAlso Not lstTables.Contains(col.BaseTable) Then lstTables.Add(col.BaseTable)
        Next
        m_objOut.B(&H81) : m_objOut.U16(lstCols.Count)
        For Each col As ResultColumn In lstCols
            col.WriteMetadata(m_objOut)
        Next
        If m_bBrowse Then
            Dim w As New TdsWriter()
            For Each strTable As String In lstTables
                w.B(2) : w.USVarChar("dbo") : w.USVarChar(strTable)
            Next
            m_objOut.LenToken(&HA4, w)
            w = New TdsWriter()
            For i As Integer = 0 To lstCols.Count - 1
                Dim col As ResultColumn = lstCols(i)
                w.B(CByte(i + 1))
                If col.BaseTable Is Nothing Then
                    w.B(0) : w.B(4)
                Else
                    w.B(CByte(lstTables.IndexOf(col.BaseTable) + 1))
                    Dim bDiff As Boolean = Not String.Equals(col.Name, col.BaseColumn, StringComparison.OrdinalIgnoreCase)
                    w.B(CByte(If(col.IsKey, 8, 0) Or If(bDiff, &H20, 0)))
                    If bDiff Then w.BVarChar(col.BaseColumn)
                End If
            Next
            m_objOut.LenToken(&HA5, w)
        End If
        For Each arr As Object() In lstRows
            m_objOut.B(&HD1)
            For i As Integer = 0 To lstCols.Count - 1
                lstCols(i).WriteValue(m_objOut, arr(i))
            Next
        Next
    End Sub
#End Region
End Class

Public Class TdsException
    Inherits Exception
    Public ReadOnly Number As Integer
    Public Sub New(iNumber As Integer, strMessage As String)
        MyBase.New(strMessage)
        Number = iNumber
    End Sub
End Class
