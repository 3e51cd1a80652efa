Imports Html5Asp

Public Class InputsTests

    <Theory>
    <InlineData(GetType(ButtonInput), "button")>
    <InlineData(GetType(Submit), "submit")>
    <InlineData(GetType(CheckboxInput), "checkbox")>
    <InlineData(GetType(RadioInput), "radio")>
    <InlineData(GetType(DateInput), "date")>
    <InlineData(GetType(MonthInput), "month")>
    <InlineData(GetType(DateTimeInput), "datetime")>
    <InlineData(GetType(DateTimeLocal), "datetime-local")>
    <InlineData(GetType(TimeInput), "time")>
    <InlineData(GetType(WeekInput), "week")>
    Public Sub EachInputRendersItsType(ByVal t As Type, ByVal strType As String)
        Dim ctl As Html5Input = Activator.CreateInstance(t)
        ctl.ID = "In1"
        ctl.Text = "v"
        Assert.Matches("^<input (onclick=.*)?type=""" & strType & """ name=""In1"" value=""v"" id=""In1"".* />$", Html(ctl))
    End Sub

    <Fact>
    Public Sub DateAndMonthWriteHtml5MinMax()
        Dim ctl As New DateInput With {.ID = "D1", .Min = #1/2/2024#, .Max = #12/31/2024#}
        Dim strHtml As String = Html(ctl)
        Assert.Contains("max=""2024-12-31""", strHtml)
        Assert.Contains("min=""2024-01-02""", strHtml)
        Assert.Contains("max=""2024-12""", Html(New MonthInput With {.Max = #12/31/2024#}))
    End Sub

    <Fact>
    Public Sub DateTimeMinStaysLocalLikeMax()
        ' Away from UTC, so a Min turned into UTC would show.
        Dim strTZ As String = Environment.GetEnvironmentVariable("TZ")
        Environment.SetEnvironmentVariable("TZ", "Asia/Tokyo")
        TimeZoneInfo.ClearCachedData()
        Try
            Dim ctl As New DateTimeLocal With {.Min = #5/5/2024 10:30:00 AM#, .Max = #5/6/2024 6:00:00 PM#}
            Dim strHtml As String = Html(ctl)
            Assert.Contains("min=""2024-05-05T10:30:00""", strHtml)
            Assert.Contains("max=""2024-05-06T18:00:00""", strHtml)
            Assert.Contains("min=""10:30:00""", Html(New TimeInput With {.Min = #5/5/2024 10:30:00 AM#}))
        Finally
            Environment.SetEnvironmentVariable("TZ", strTZ)
            TimeZoneInfo.ClearCachedData()
        End Try
    End Sub

    <Fact>
    Public Sub PostbackSetsText()
        Dim ctl As New DateInput With {.ID = "D1", .Text = "2024-01-01"}
        Dim colPost As New NameValueCollection From {{"D1", "2024-05-05"}}
        Assert.True(CType(ctl, IPostBackDataHandler).LoadPostData("D1", colPost))
        Assert.Equal("2024-05-05", ctl.Text)
        Assert.Contains("value=""2024-05-05""", Html(ctl))
        Assert.False(CType(ctl, IPostBackDataHandler).LoadPostData("D1", colPost))
    End Sub

    <Fact>
    Public Sub ButtonPostsBackAndRaisesClick()
        Dim ctl As New Submit With {.ID = "B1", .Text = "Go", .FormMethod = ButtonInput.Method.PostData}
        Dim intClicks As Integer = 0
        AddHandler ctl.Click, Sub() intClicks += 1
        Dim strHtml As String = Html(ctl)
        Assert.Contains("__doPostBack(", strHtml)
        Assert.Contains("formmethod=""post""", strHtml)
        CType(ctl, IPostBackEventHandler).RaisePostBackEvent("Other")
        CType(ctl, IPostBackEventHandler).RaisePostBackEvent("Click")
        Assert.Equal(1, intClicks)
        ' a FormAction bound to Nothing writes no formaction
        Assert.DoesNotContain("formaction", Html(New ButtonInput With {.ID = "B2", .FormAction = Nothing}))
    End Sub

    <Fact>
    Public Sub ResetConfirmsAndResetsItsForm()
        Dim strHtml As String = Html(New Reset With {.ID = "R1", .Form = "form1"})
        Assert.Contains("document.form1.reset();", strHtml)
        Assert.Contains("type=""reset""", strHtml)
        Assert.DoesNotContain("__doPostBack", strHtml)
    End Sub

    <Fact>
    Public Sub CheckedBoxRendersChecked()
        Assert.Contains("checked=""checked""", Html(New CheckboxInput With {.Checked = True}))
    End Sub
End Class
