Imports Html5Asp

Public Class LinksTests
    <Fact>
    Public Sub EmailLinkWritesMailTo()
        Dim ctl As New EmailLink With {.ID = "E1", .MailTo = "a@b.example", .Subject = "Hi", .Text = "Mail"}
        Assert.Equal("<a id=""E1"" href=""mailto:a@b.example?subject=Hi"">Mail</a>", Html(ctl))
    End Sub

    <Fact>
    Public Sub PhoneLinkDialsTextWhenTelUnset()
        Assert.Contains("href=""tel:555 0100""", Html(New PhoneLink With {.Text = "555 0100"}))
        Assert.Contains("href=""tel:5550199""", Html(New PhoneLink With {.Text = "x", .Tel = " 5550199 "}))
    End Sub

    <Fact>
    Public Sub MapLinkWritesDirections()
        Dim ctl As New MapLink With {.Start = "A", .Finish = "B", .Text = "Map"}
        Assert.Contains("href=""http://maps.google.com/maps?saddr=A&amp;daddr=B"">Map</a>", Html(ctl))
    End Sub
End Class
