' Stands in for SQL Server's databases and system catalog: each SQL Server database is a PostgreSQL
' database (lower-case name) made from a template that holds Compat.sql; the declared T-SQL type and
' the case of each table and column name are kept in tds.columns of that database.
Imports System.Collections.Concurrent

Public Class TableInfo
    Public Name As String                       ' declared case
    Public Columns As New Dictionary(Of Integer, ColumnInfo)
End Class

Public Class ColumnInfo
    Public Name As String                       ' declared case
    Public Type As SqlType                      ' Nothing when not declared through the stand-in
    Public NotNull As Boolean
    Public IsKey As Boolean
    Public IsIdentity As Boolean
End Class

Public Module Catalog
    Public PgConnectionString As String = "Host=127.0.0.1;Port=5432;Username=postgres;Password=postgres"
    Private Const TEMPLATE As String = "tds_template"
    Private ReadOnly m_colTables As New ConcurrentDictionary(Of String, TableInfo)
    Private ReadOnly m_colKeys As New ConcurrentDictionary(Of String, List(Of String()))
    Private ReadOnly m_objLock As New Object()

    Public Function PgName(strDb As String) As String
        Return strDb.Trim().Trim("["c, "]"c).ToLowerInvariant()
    End Function

    Public Function ConnectionString(strDb As String, Optional bPooling As Boolean = True) As String
        Dim b As New NpgsqlConnectionStringBuilder(PgConnectionString)
        b.Database = PgName(strDb)
        b.Options = "-c search_path=dbo,public -c DateStyle=ISO,MDY -c standard_conforming_strings=on"
        b.Pooling = bPooling
        b.Enlist = False
        b.CommandTimeout = 0
        Return b.ConnectionString
    End Function

    Public Function Open(strDb As String) As NpgsqlConnection
        Dim cn As New NpgsqlConnection(ConnectionString(strDb))
        cn.Open()
        Return cn
    End Function

    Private Function Admin() As NpgsqlConnection
        Dim cn As New NpgsqlConnection(ConnectionString("postgres", False))
        cn.Open()
        Return cn
    End Function

    Public Function Exists(strDb As String) As Boolean
        Using cn As NpgsqlConnection = Admin(), cmd As New NpgsqlCommand("SELECT 1 FROM pg_database WHERE datname = $1", cn)
            cmd.Parameters.Add(New NpgsqlParameter With {.Value = PgName(strDb)})
            Return cmd.ExecuteScalar() IsNot Nothing
        End Using
    End Function

    ''' <summary>Creates the template (with Compat.sql) and the master database when missing.</summary>
    Public Sub Prepare()
        If Not Exists(TEMPLATE) Then
            Using cn As NpgsqlConnection = Admin(), cmd As New NpgsqlCommand("CREATE DATABASE " & TEMPLATE, cn)
                cmd.ExecuteNonQuery()
            End Using
        End If
        ' the template and every database made from it get the current Compat.sql
        Dim lstDbs As New List(Of String)
        Using cn As NpgsqlConnection = Admin(), cmd As New NpgsqlCommand("SELECT datname::text FROM pg_database WHERE datallowconn AND datname NOT IN ('postgres', 'template1')", cn)
            Using rd As NpgsqlDataReader = cmd.ExecuteReader()
                While rd.Read()
                    lstDbs.Add(rd.GetString(0))
                End While
            End Using
        End Using
        For Each strDb As String In lstDbs
            Using cn As New NpgsqlConnection(ConnectionString(strDb, False))
                cn.Open()
                Dim bOurs As Boolean
                Using cmd As New NpgsqlCommand("SELECT to_regnamespace('tds') IS NOT NULL OR to_regnamespace('dbo') IS NOT NULL", cn)
                    bOurs = CBool(cmd.ExecuteScalar())
                End Using
                If bOurs OrElse strDb = TEMPLATE Then
                    Using cmd As New NpgsqlCommand(File.ReadAllText(Path.Combine(AppContext.BaseDirectory, "Compat.sql")), cn)
                        cmd.ExecuteNonQuery()
                    End Using
                End If
            End Using
        Next
        If Not Exists("master") Then CreateDatabase("master")
    End Sub

    Public Sub CreateDatabase(strDb As String)
        SyncLock m_objLock
            Using cn As NpgsqlConnection = Admin(), cmd As New NpgsqlCommand("CREATE DATABASE " & Rewriter.QuoteName(PgName(strDb)) & " TEMPLATE " & TEMPLATE, cn)
                cmd.ExecuteNonQuery()
            End Using
        End SyncLock
    End Sub

    Public Sub DropDatabase(strDb As String)
        NpgsqlConnection.ClearAllPools()
        Using cn As NpgsqlConnection = Admin(), cmd As New NpgsqlCommand("DROP DATABASE " & Rewriter.QuoteName(PgName(strDb)) & " WITH (FORCE)", cn)
            cmd.ExecuteNonQuery()
        End Using
        Forget()
    End Sub

    ''' <summary>After DDL: table shapes may have changed.</summary>
    Public Sub Forget()
        m_colTables.Clear()
        m_colKeys.Clear()
    End Sub

    ''' <summary>Primary key columns of a table in key order: {name, "uuid" or other PostgreSQL type}; empty when none.</summary>
    Public Function KeyColumns(cn As NpgsqlConnection, strTable As String) As List(Of String())
        Dim strKey As String = cn.Database & "/" & strTable.ToLowerInvariant()
        Dim lst As List(Of String()) = Nothing
        If m_colKeys.TryGetValue(strKey, lst) Then Return lst
        lst = New List(Of String())
        Const SQL As String = "SELECT a.attname::text, format_type(a.atttypid, NULL) FROM pg_index i " &
            "JOIN pg_class c ON c.oid = i.indrelid AND c.relkind = 'r' " &
            "CROSS JOIN LATERAL unnest(i.indkey::int2[]) WITH ORDINALITY k(attnum, n) " &
            "JOIN pg_attribute a ON a.attrelid = i.indrelid AND a.attnum = k.attnum " &
            "WHERE i.indrelid = to_regclass($1) AND i.indisprimary ORDER BY k.n"
        Using cmd As New NpgsqlCommand(SQL, cn)
            cmd.Parameters.Add(New NpgsqlParameter With {.Value = Rewriter.QuoteName(strTable)})
            Using rd As NpgsqlDataReader = cmd.ExecuteReader()
                While rd.Read()
                    lst.Add({rd.GetString(0), rd.GetString(1)})
                End While
            End Using
        End Using
        m_colKeys(strKey) = lst
        Return lst
    End Function

    ''' <summary>Keeps the declared types and name case of a table created through the stand-in.</summary>
    Public Sub Record(cn As NpgsqlConnection, strTable As String, colColumns As List(Of Rewriter.DeclaredColumn))
        Using cmd As New NpgsqlCommand("DELETE FROM tds.columns WHERE table_lc = $1", cn)
            cmd.Parameters.Add(New NpgsqlParameter With {.Value = strTable.ToLowerInvariant()})
            cmd.ExecuteNonQuery()
        End Using
        Dim lst As New List(Of Rewriter.DeclaredColumn)(colColumns)
        lst.Insert(0, New Rewriter.DeclaredColumn With {.Name = "", .TypeText = ""})
        For i As Integer = 0 To lst.Count - 1
            Using cmd As New NpgsqlCommand("INSERT INTO tds.columns VALUES ($1, $2, $3, $4, $5, $6)", cn)
                For Each v As Object In New Object() {strTable.ToLowerInvariant(), lst(i).Name.ToLowerInvariant(), strTable, lst(i).Name, lst(i).TypeText, i}
                    cmd.Parameters.Add(New NpgsqlParameter With {.Value = v})
                Next
                cmd.ExecuteNonQuery()
            End Using
        Next
        Forget()
    End Sub

    ''' <summary>The table or view with this OID, with declared names and types where known.</summary>
    Public Function Table(cn As NpgsqlConnection, uOid As UInteger) As TableInfo
        Dim strKey As String = cn.Database & "/" & uOid
        Dim objTable As TableInfo = Nothing
        If m_colTables.TryGetValue(strKey, objTable) Then Return objTable
        objTable = New TableInfo()
        Const SQL As String = "SELECT c.relname::text, a.attnum::int, a.attname::text, a.attnotnull, a.attidentity <> '', " &
            "EXISTS (SELECT 1 FROM pg_index i WHERE i.indrelid = c.oid AND i.indisprimary AND a.attnum = ANY (i.indkey)), " &
            "t.table_name, m.column_name, m.type_text " &
            "FROM pg_class c JOIN pg_attribute a ON a.attrelid = c.oid AND a.attnum > 0 AND NOT a.attisdropped " &
            "LEFT JOIN tds.columns t ON t.table_lc = c.relname AND t.column_lc = '' " &
            "LEFT JOIN tds.columns m ON m.table_lc = c.relname AND m.column_lc = a.attname " &
            "WHERE c.oid = $1"
        Using cmd As New NpgsqlCommand(SQL, cn)
            cmd.Parameters.Add(New NpgsqlParameter With {.Value = uOid, .NpgsqlDbType = NpgsqlTypes.NpgsqlDbType.Oid})
            Using rd As NpgsqlDataReader = cmd.ExecuteReader()
                While rd.Read()
                    objTable.Name = If(rd.IsDBNull(6), rd.GetString(0), rd.GetString(6))
                    Dim col As New ColumnInfo With {
                        .Name = If(rd.IsDBNull(7), rd.GetString(2), rd.GetString(7)),
                        .Type = If(rd.IsDBNull(8) OrElse rd.GetString(8) = "", Nothing, SqlType.Parse(rd.GetString(8))),
                        .NotNull = rd.GetBoolean(3), .IsIdentity = rd.GetBoolean(4), .IsKey = rd.GetBoolean(5)}
                    objTable.Columns(rd.GetInt32(1)) = col
                End While
            End Using
        End Using
        m_colTables(strKey) = objTable
        Return objTable
    End Function
End Module
