' One test at a time: InputsTests sets TZ, and setenv beside other threads can crash Mono.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
''' <summary>Renders a control the way a page does: the control on a Page, the Page rendered.</summary>
Public Module Render
    Public Function Html(ByVal ctl As Control) As String
        ' Outside a request the page is never in its render phase, which event validation wants.
        Dim objPage As New Page With {.EnableEventValidation = False}
        objPage.Controls.Add(ctl)
        Dim objWriter As New StringWriter()
        objPage.RenderControl(New HtmlTextWriter(objWriter))
        Return objWriter.ToString()
    End Function
End Module
