Imports Html5Asp

Public Class CanvasTests
    <Fact>
    Public Sub CanvasDrawsItsBackgroundImage()
        Dim ctl As New Canvas With {.ID = "C1", .Width = 100, .Height = 50, .BgImgPath = "bg.png", .BgImgX = 10, .BgImgY = 20}
        Dim strHtml As String = Html(ctl)
        Assert.StartsWith("<canvas id=""C1"" name=""C1"" height=""50"" width=""100""></canvas>", strHtml)
        Assert.Contains("myImg.src = ""bg.png"";", strHtml)
        Assert.Contains("myContext.drawImage(myImg, 10, 20);", strHtml)
    End Sub
End Class
