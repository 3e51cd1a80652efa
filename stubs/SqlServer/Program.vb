' Stands in for Microsoft SQL Server: the entry point. Listens for TDS on 127.0.0.1 (and ::1) at the
' port given by --port (default 1433) and answers SQL Browser (SSRP) on UDP 1434 so that instance names
' such as .\SQLExpress resolve to that port. Statements run on PostgreSQL (--pg connection string).
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Public Module Program
    Private m_strLog As String
    Private ReadOnly m_objLogLock As New Object()
    Private m_iPort As Integer = 1433

    Public Sub Log(s As String)
        Dim strLine As String = DateTime.Now.ToString("HH:mm:ss.fff") & " " & s
        SyncLock m_objLogLock
            If m_strLog Is Nothing Then Console.WriteLine(strLine) Else File.AppendAllText(m_strLog, strLine & Environment.NewLine)
        End SyncLock
    End Sub

    Public Function Main(args As String()) As Integer
        Dim iBrowser As Integer = 1434
        For i As Integer = 0 To args.Length - 2
            Select Case args(i)
                Case "--port" : m_iPort = CInt(args(i + 1))
                Case "--browser-port" : iBrowser = CInt(args(i + 1))
                Case "--pg" : Catalog.PgConnectionString = args(i + 1)
                Case "--log" : m_strLog = args(i + 1)
            End Select
        Next
        Catalog.Prepare()
        Dim lstListeners As New List(Of TcpListener) From {New TcpListener(IPAddress.Loopback, m_iPort)}
        If Socket.OSSupportsIPv6 Then lstListeners.Add(New TcpListener(IPAddress.IPv6Loopback, m_iPort))
        For Each l As TcpListener In lstListeners
            Try
                l.Start()
                Dim objListener As TcpListener = l
                Dim t As New Thread(Sub() Accept(objListener)) With {.IsBackground = True}
                t.Start()
            Catch ex As SocketException When l.LocalEndpoint.AddressFamily = AddressFamily.InterNetworkV6
            End Try
        Next
        If iBrowser > 0 Then
            Dim t As New Thread(Sub() Browser(iBrowser)) With {.IsBackground = True}
            t.Start()
        End If
        Log("SQL Server stand-in listening on 127.0.0.1," & m_iPort & " (SQL Browser on UDP " & iBrowser & ")")
        Thread.Sleep(Timeout.Infinite)
        Return 0
    End Function

    Private Sub Accept(l As TcpListener)
        While True
            Dim c As TcpClient = l.AcceptTcpClient()
            c.NoDelay = True
            Dim t As New Thread(Sub() Call New Session(c).Run()) With {.IsBackground = True}
            t.Start()
        End While
    End Sub

    ''' <summary>SSRP: CLNT_UCAST_INST (4) asks for one instance, CLNT_UCAST_EX (3) / CLNT_BCAST_EX (2) for all;
    ''' every instance name is this server.</summary>
    Private Sub Browser(iPort As Integer)
        Try
            Using u As New UdpClient(New IPEndPoint(IPAddress.Loopback, iPort))
                While True
                    Dim ep As New IPEndPoint(IPAddress.Any, 0)
                    Dim arr As Byte() = u.Receive(ep)
                    If arr.Length = 0 Then Continue While
                    Dim strInstance As String = "MSSQLSERVER"
                    If arr(0) = 4 AndAlso arr.Length > 1 Then strInstance = Encoding.ASCII.GetString(arr, 1, arr.Length - 1).TrimEnd(ControlChars.NullChar).ToUpperInvariant()
                    If arr(0) < 2 OrElse arr(0) > 4 Then Continue While
                    Dim strReply As String = "ServerName;" & Dns.GetHostName() & ";InstanceName;" & strInstance & ";IsClustered;No;Version;15.0.2000.5;tcp;" & m_iPort & ";;"
                    Dim arrText As Byte() = Encoding.ASCII.GetBytes(strReply)
                    Dim arrOut(arrText.Length + 2) As Byte
                    arrOut(0) = 5 : arrOut(1) = CByte(arrText.Length And &HFF) : arrOut(2) = CByte(arrText.Length >> 8)
                    Array.Copy(arrText, 0, arrOut, 3, arrText.Length)
                    u.Send(arrOut, arrOut.Length, ep)
                End While
            End Using
        Catch ex As Exception
            Log("SQL Browser not started: " & ex.Message)
        End Try
    End Sub
End Module
