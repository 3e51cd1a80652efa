Public Class NavigationTag
    Inherits System.Web.UI.UserControl

    ' The breadcrumb of the page. Each page adds its path once, on first load; the links are kept
    ' in the view state so that postbacks show them again.
    Private ReadOnly Property arLinks() As ArrayList
        Get
            If ViewState("arLinks") Is Nothing Then ViewState("arLinks") = New ArrayList
            Return CType(ViewState("arLinks"), ArrayList)
        End Get
    End Property

    Public Sub AddLink(ByVal strText As String, ByVal strUrl As String)
        Dim arList As ArrayList = arLinks
        arList.Add(New Pair(strText, strUrl))
        ViewState("arLinks") = arList
    End Sub

    Protected Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreRender
        Dim sbLinks As New StringBuilder
        Dim i As Integer
        For i = 0 To arLinks.Count - 1
            Dim objLink As Pair = CType(arLinks(i), Pair)
            If i > 0 Then sbLinks.Append(" &gt; ")
            sbLinks.Append("<a href=""" & HttpUtility.HtmlAttributeEncode(CStr(objLink.Second)) & """>" & HttpUtility.HtmlEncode(CStr(objLink.First)) & "</a>")
        Next
        litNavigation.Text = sbLinks.ToString
    End Sub

End Class
