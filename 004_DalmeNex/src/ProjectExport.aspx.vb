''' <summary>
''' ASP.NET web page class that holds a project identifier as a string field.
''' </summary>
Public Class ProjectExport
    Inherits System.Web.UI.Page
    Dim strProjectId As String

End Class
