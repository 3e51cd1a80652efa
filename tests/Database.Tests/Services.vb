''' <summary>
''' Starts PostgreSQL and the SQL Server stand-in (start/services.sh, which also loads the database
''' script when there is one) once per test run, before a test touches the database.
''' </summary>
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
Public Module Services
    Private m_bStarted As Boolean
    Public ReadOnly Property Root As String
        Get
            Dim strDir As String = AppDomain.CurrentDomain.BaseDirectory
            While Not File.Exists(Path.Combine(strDir, "DalmeNex.slnx"))
                strDir = Path.GetDirectoryName(strDir.TrimEnd("/"c))
            End While
            Return strDir
        End Get
    End Property

    Public Sub Start()
        If m_bStarted Then Return
        Dim p As Process = Process.Start(New ProcessStartInfo("bash", """" & Path.Combine(Root, "start/services.sh") & """") With {.UseShellExecute = False})
        p.WaitForExit()
        Assert.Equal(0, p.ExitCode)
        m_bStarted = True
    End Sub
End Module
