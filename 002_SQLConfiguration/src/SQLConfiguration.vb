Imports Microsoft.Win32
Imports System.IO
Public Class SQLConfiguration
    Private Sub SQLConfiguration_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Try
            Dim theVersion As System.Version = Environment.OSVersion.Version
            Dim RegPath As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\BraveTra Inc.\BraveTra Download\")
            Dim Path As String = CStr(RegPath.GetValue("Path"))
            RegPath.Close()
            Dim SQLInstance As String
            Using sr As StreamReader = New StreamReader(Path & "UpdateConfig.txt")
                SQLInstance = sr.ReadLine()
            End Using

            Path &= "App_Data\"
            Dim ProcessInfo As ProcessStartInfo
            ProcessInfo = New ProcessStartInfo()
            ' Must stay True, because the "runas" verb is only honoured when the shell starts the
            ' process.
            ProcessInfo.UseShellExecute = True
            ProcessInfo.FileName = "SQLCMD"
            ' Quotes are stripped from the server name so it cannot close the quoted -S argument
            ' early.
            ProcessInfo.Arguments = "-S " & Chr(34) & Replace(SQLInstance, Chr(34), "") & Chr(34) & " -i " & Chr(34) & Path & "BraveTraDataBaseScript.sql" & Chr(34) & " -o " & Chr(34) & Path & "SQLOutput.txt" & Chr(34)
            ProcessInfo.WorkingDirectory = ""
            ProcessInfo.Verb = "runas"
            ' Not awaited: closing the form ends the app while SQLCMD keeps running.
            Process.Start(ProcessInfo)


        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
        Close()
    End Sub
End Class
