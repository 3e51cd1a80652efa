' Reads an install folder from the registry and a SQL Server instance name from a file there, then
' starts SQLCMD elevated to run a database script and closes the form.
Imports Microsoft.Win32
Imports System.IO
Public Class SQLConfiguration
    Private Sub SQLConfiguration_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Try
            Dim RegKey As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\BraveTra Inc.\BraveTra Download\")
            Dim Path As String = CStr(RegKey.GetValue("Path"))
            RegKey.Close()
            Dim SQLInstance As String
            Using sr As StreamReader = New StreamReader(Path & "UpdateConfig.txt")
                SQLInstance = sr.ReadLine()
            End Using

            Path &= "App_Data\"
            Dim ProcessInfo As ProcessStartInfo
            ProcessInfo = New ProcessStartInfo()
            ProcessInfo.UseShellExecute = True
            ProcessInfo.FileName = "SQLCMD"
            ' Quotes are stripped from the instance name before it is wrapped in quotes, so an
            ' already quoted value is not doubled.
            ProcessInfo.Arguments = "-S " & ControlChars.Quote & Replace(SQLInstance, ControlChars.Quote, "") & ControlChars.Quote & " -i " & ControlChars.Quote & Path & "BraveTraDataBaseScript.sql" & ControlChars.Quote & " -o " & ControlChars.Quote & Path & "SQLOutput.txt" & ControlChars.Quote
            ProcessInfo.WorkingDirectory = ""
            ' The runas verb requests elevation and needs UseShellExecute set to True.
            ProcessInfo.Verb = "runas"
            Process.Start(ProcessInfo)


        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
        ' Runs after success or error, and SQLCMD is not awaited.
        Close()
    End Sub
End Class
