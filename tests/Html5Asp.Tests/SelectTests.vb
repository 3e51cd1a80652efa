Imports Html5Asp

Public Class SelectTests
    <Fact>
    Public Sub SelectWritesHtml5AttributesAndEmptyTextFirst()
        Dim ctl As New Html5Select With {.ID = "S1", .Required = True, .Multiple = True, .Form = "form1", .EmptyText = "Pick one"}
        ctl.Items.Add(New ListItem("Volvo", "volvo"))
        Dim strHtml As String = Html(ctl)
        Assert.StartsWith("<select ", strHtml)
        Assert.Contains("multiple=""multiple""", strHtml)
        Assert.Contains("form=""form1""", strHtml)
        Assert.Contains("required=""required""", strHtml)
        Assert.Matches("<option value="""">Pick one</option>\s*<option value=""volvo"">Volvo</option>", strHtml)
    End Sub
End Class
