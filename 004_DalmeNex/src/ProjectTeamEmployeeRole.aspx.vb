''' <summary>
''' Web Forms page class that adds no behaviour beyond the base page.
''' </summary>
Public Class ProjectTeamEmployeeRole
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Handles Me.Load runs this on every request, postbacks included; it does nothing.
    ''' </summary>
    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load

    End Sub

End Class
