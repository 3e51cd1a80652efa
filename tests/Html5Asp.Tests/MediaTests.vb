Imports Html5Asp

Public Class MediaTests
    <Fact>
    Public Sub AudioWritesItsTag()
        Dim ctl As New Audio With {.ID = "A1", .Source = "song.mp3", .ControlsOn = True, .PreLoad = MediaElement.MediaPreLoad.Metadata}
        Assert.Equal("<audio id=""A1"" name=""A1"" src=""song.mp3"" controls preload=""metadata""></audio>", Html(ctl))
    End Sub

    <Fact>
    Public Sub VideoWritesOneSourcePerEntry()
        Dim ctl As New Video With {.ID = "V1", .Poster = "poster.png", .Width = 320, .Height = 240}
        ctl.AddSource("movie.mp4")
        ctl.AddSource("movie.ogv")
        Dim strHtml As String = Html(ctl)
        Assert.StartsWith("<video id=""V1"" name=""V1"" preload=""none"" poster=""poster.png"" height=""240"" width=""320"">", strHtml)
        Assert.Matches("<source src=""movie.mp4"" />\s*<source src=""movie.ogv"" />\s*</video>", strHtml)
    End Sub
End Class
