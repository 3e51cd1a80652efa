' Takes an instance name typed into the form and points the installed web application's database
' settings at it. On submit, the install folder is read from the Path value of a registry key
' under the local machine hive. Both connection entries in that folder's Web.config are then
' rewritten, after which the instance name is written to UpdateConfig.txt in the same folder. Any
' exception is shown in a message box, and the form closes either way.
Imports Microsoft
Imports System.IO
Imports System.Security.Permissions
Imports System.Xml


Public Class Update

    Private Sub Update_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.Focus()
    End Sub

    Private Sub UpDateWebConfig(ByVal path As String)

        Dim XMLdoc As New XmlDocument
        ' The folder is joined by plain concatenation, so it must end with a separator: "C:\App\"
        ' gives "C:\App\Web.config".
        XMLdoc.Load(path + "Web.config")
        'Find Connection String and set the proper attribute 
        Dim ConnectionStringElement As XmlNode = XMLdoc.SelectSingleNode("/configuration/connectionStrings/add[@name='BraveTraGuidConnectionString']")
        ' A missing entry is skipped, leaving that setting unchanged.
        If Not (ConnectionStringElement Is Nothing) Then
            ConnectionStringElement.Attributes("connectionString").Value = "Data Source=" + txtInstanceName.Text + ";Database=BraveTraV2;Integrated Security=True"
        End If
        'Find the connection string in appSettings and set its value
        Dim ConnStringSetting As XmlNode = XMLdoc.SelectSingleNode("/configuration/appSettings/add[@key='connString']")
        If Not (ConnStringSetting Is Nothing) Then
            ConnStringSetting.Attributes("value").Value = "Data Source=" + txtInstanceName.Text + ";Database=BraveTraV2;Integrated Security=True"
        End If
        ' Saving happens once after both edits, so a failed load leaves the file untouched.
        XMLdoc.Save(path + "Web.config")
    End Sub

    Private Sub btnSubmit_Click(sender As Object, e As EventArgs) Handles btnSubmit.Click
        Try
            Dim regKeyapp As Microsoft.Win32.RegistryKey, strKeyPath As String
            strKeyPath = "Software\BraveTra Inc.\BraveTra Download\"
            ' OpenSubKey returns Nothing when the key is absent, and the GetValue call then throws
            ' into the Catch below.
            regKeyapp = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(strKeyPath)
            'Read the path to webconfig directory

            Dim path = regKeyapp.GetValue("Path")
            ' The instance file is written only if the config update did not throw.
            UpDateWebConfig(path)
            'save the instance name to the same folder
            SaveInstanceName(path)

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        Me.Close()
    End Sub

    Private Sub SaveInstanceName(path As String)
        'Save the instance name from textbox in the given folder
        Dim filePath As String = path + "UpdateConfig.txt"
        If System.IO.File.Exists(filePath) Then
            System.IO.File.Delete(filePath)
        End If
        ' Any old file was already deleted, so the stream starts empty and the seek to the end
        ' stays at position zero.
        Dim fs As FileStream = New FileStream(filePath, FileMode.Create, FileAccess.Write)
        Dim sw As StreamWriter = New StreamWriter(fs)
        'Write into file
        sw.BaseStream.Seek(0, SeekOrigin.End)
        sw.WriteLine(txtInstanceName.Text)
        sw.Flush()
        sw.Close()
        fs.Close()
    End Sub
End Class
