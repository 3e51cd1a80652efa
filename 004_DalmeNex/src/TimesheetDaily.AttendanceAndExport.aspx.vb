Imports System.IO
Imports System.Text
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports TTS
Imports TTS.SharedFunction
Imports System.Data
Partial Public Class TimesheetDaily
    Inherits System.Web.UI.Page
#Region "Control Field"

#End Region
#Region "Event Grid"
    Private Sub grdEmployeeAttendance_Sorting(ByVal sender As Object, ByVal e As GridViewSortEventArgs) Handles grdEmployeeAttendance.Sorting
        If Me.ViewState("sortExpr") = e.SortExpression Then
            If Not Me.ViewState("sortExprType") Is Nothing Then
                If Me.ViewState("sortExprType") = " DESC" Then
                    Me.ViewState("sortExprType") = " ASC"
                ElseIf Me.ViewState("sortExprType") = " ASC" Then
                    Me.ViewState("sortExprType") = " DESC"
                End If
            End If
        Else
            Me.ViewState("sortExprType") = " ASC"
        End If
        Me.ViewState("sortExpr") = e.SortExpression

        grdEmployeeAttendance.DataSource = BindGrid()
        grdEmployeeAttendance.DataBind()
        Call ClearValue(True, "")
        txtSearch.Text = ""
    End Sub

    Private Function BindGrid() As DataView
        Dim objdv As New DataView
        Try
            dt = objEmployeeAttendances.GetEmployeeAttendanceDataTable(True, "", ddEmployee.SelectedValue, labDate.Text, #1/1/1900#, #1/1/1900#, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", strFieldEmployeeAttendance, strJoinEmployeeAttendance)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        If Not Me.ViewState("sortExpr") Is Nothing Then
            objdv = New DataView()
            objdv.Table = dt
            objdv.Sort = Me.ViewState("sortExpr") & Me.ViewState("sortExprType")
        Else
            objdv = dt.DefaultView
        End If
        Return objdv

    End Function
    Private Function BindGrid(ByVal strSearch As String) As DataView
        Dim objdv As New DataView
        Try
            dt = objEmployeeAttendances.GetEmployeeAttendanceDataTable(True, "", ddEmployee.SelectedValue, labDate.Text, #1/1/1900#, #1/1/1900#, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", strFieldEmployeeAttendance, strJoinEmployeeAttendance)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        objdv = New DataView()
        objdv.Table = dt
        objdv.Sort = String.Empty

        Dim strFilter As String = System.Text.RegularExpressions.Regex.Replace(strSearch.Replace("'", "''"), "[\[\]\*%]", "[$0]")
        objdv.RowFilter = "AttendanceIn LIKE '%" & strFilter & "%' Or AttendanceOut LIKE '%" & strFilter & "%' Or StatusName LIKE '%" & strFilter & "%' Or AbsenceTypeName LIKE '%" & strFilter & "%'"
        Return objdv
    End Function
    Private Sub ClearValueEmployeeAttendance()
        txtAttendanceIn.Text = ""
        txtAttendanceOut.Text = ""
        ddAbsenceType.SelectedIndex = -1
        radStatus.SelectedIndex = 0
        grdEmployeeAttendance.SelectedIndex = -1
        Me.ViewState("IDExprEmployeeAttendance") = Nothing
        imgSave.Visible = True
        imgDelete.Visible = False
        imgupdate.Visible = False
    End Sub
    Private Sub SetValueEmployeeAttendance(ByVal strID As String)
        Try
            objEmployeeAttendance = objEmployeeAttendances.GetById(strID)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        txtAttendanceIn.Text = IIf(objEmployeeAttendance.AttendanceIn = #1/1/1900#, "", objEmployeeAttendance.AttendanceIn.ToString("HH:mm"))
        txtAttendanceOut.Text = IIf(objEmployeeAttendance.AttendanceOut = #1/1/1900#, "", objEmployeeAttendance.AttendanceOut.ToString("HH:mm"))
        Call SetAbsenceTypeDropdown()
        Call SetValuesStatus(objEmployeeAttendance.StatusId.ToString)
        imgSave.Visible = False
        imgDelete.Visible = True
        imgupdate.Visible = True
        imgDelete.Attributes("onclick") = "javascript:return confirm('Delete Employee Attendance ?')"

    End Sub
#End Region
    Private Sub btnSearch_Click(sender As Object, e As EventArgs) Handles btnSearch.Click
        Dim strSearch = txtSearch.Text
        If strSearch.Length > 0 Then
            grdEmployeeAttendance.DataSource = BindGrid(strSearch)
        Else
            grdEmployeeAttendance.DataSource = BindGrid()
        End If
        grdEmployeeAttendance.DataBind()
        Call ClearValue(True, "")
    End Sub
    Private Sub btnback_Click(sender As Object, e As EventArgs) Handles btnback.Click
        Response.Redirect("Dashboard.aspx")
    End Sub
    Private Sub imgupdate_Click(sender As Object, e As EventArgs) Handles imgupdate.Click
        If Not Me.ViewState("IDExprEmployeeAttendance") Is Nothing Then
            Try
                objEmployeeAttendance = objEmployeeAttendances.GetById(Me.ViewState("IDExprEmployeeAttendance").ToString)
            Catch ex As Exception
                Session("ses_objException") = ex
                Response.Redirect("ErrorPage.aspx")
            End Try
            If Session("ses_objEmployee").IsEmployeeHaveRole("40660cae-ea8f-420c-966f-eb0d1eb4a023") Or CDate(labDate.Text).ToShortDateString = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue)).ToShortDateString Then
                GetValuseEmployeeAttendance(True)
                SaveValuesEmployeeAttendance()
                ClearValueEmployeeAttendance()
                upAddIn.Visible = False
                Call DataGridEmployeeAttendance()
            End If
        End If
    End Sub
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ClearValue(True, "")
        upAddIn.Visible = False
    End Sub
    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click
        ClearValue(True, "")
        upAddIn.Visible = True
        Me.imgupdate.Visible = False
        If objTimesheetSetup.UseGeoMap Then
            ScriptManager.RegisterStartupScript(Me, GetType(Page), "AssigningGeoCoordinates", "AssigningGeoCoordinates();", True)
        End If
    End Sub
    Private Sub imgDelete_Click(sender As Object, e As EventArgs) Handles imgDelete.Click
        If Not Me.ViewState("IDExprEmployeeAttendance") Is Nothing Then
            Try
                objEmployeeAttendance = objEmployeeAttendances.SetStatusGUID(Me.ViewState("IDExprEmployeeAttendance").ToString, "30c0ecbb-ef4c-405f-96c1-e18f5be92439")
            Catch ex As Exception
                Session("ses_objException") = ex
                Response.Redirect("ErrorPage.aspx")
            End Try
            SaveValuesEmployeeAttendance()
            ClearValueEmployeeAttendance()
            upAddIn.Visible = False
            Call DataGridEmployeeAttendance()
        End If
    End Sub
    Private Sub imgSave_Click(sender As Object, e As EventArgs) Handles imgSave.Click
        If grdEmployeeAttendance.Rows.Count < 1 Then
            If txtAttendanceIn.Text <> "__:__" Then
                If Session("ses_objEmployee").IsEmployeeHaveRole("40660cae-ea8f-420c-966f-eb0d1eb4a023") Or CDate(labDate.Text).ToShortDateString = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue)).ToShortDateString Then
                    lblMoreThanOneRecord.Visible = False
                    GetValuseEmployeeAttendance()
                    SaveValuesEmployeeAttendance()
                    ClearValue(True, "")
                    upAddIn.Visible = False
                    Call DataGridEmployeeAttendance()
                End If
            End If
        Else
            lblMoreThanOneRecord.Visible = True
        End If
    End Sub
    Private Sub GetValuseEmployeeAttendance(Optional ByVal bEdit As Boolean = False)
        If Not Me.ViewState("IDExprEmployeeAttendance") Is Nothing Then
            objEmployeeAttendance.EmployeeAttendanceId = New Guid(Me.ViewState("IDExprEmployeeAttendance").ToString)

            If Not objEmployeeAttendance.StatusId = New Guid(radStatus.SelectedItem.Value) Then
                objEmployeeAttendance = objEmployeeAttendances.SetStatusGUID(Me.ViewState("IDExprEmployeeAttendance").ToString, radStatus.SelectedItem.Value)
            End If

            objEmployeeAttendance.ModificationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue)).ToShortDateString
            objEmployeeAttendance.ModifyById = New Guid(Session("ses_objEmployee").EmployeeId.ToString)

        Else
            objEmployeeAttendance.StatusId = New Guid(radStatus.SelectedItem.Value)
            objEmployeeAttendance.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue)).ToShortDateString
            objEmployeeAttendance.CreatedById = New Guid(Session("ses_objEmployee").EmployeeId.ToString)
            objEmployeeAttendance.CreationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue)).ToShortDateString
        End If
        objEmployeeAttendance.AccountId = New Guid(Session("ses_objEmployee").AccountId.ToString)
        objEmployeeAttendance.EmployeeId = DropDownValue(ddEmployee)
        objEmployeeAttendance.AttendanceDate = labDate.Text

        If HFAttendance.Value <> "" Then
            objEmployeeAttendance.Latitude = HFAttendance.Value.Split("$")(0)
            objEmployeeAttendance.Longitude = HFAttendance.Value.Split("$")(1)
            objEmployeeAttendance.GeoLocation = HFAttendance.Value.Split("$")(2)
        End If

        objEmployeeAttendance.AttendanceIn = IIf(txtAttendanceIn.Text = "", #1/1/1900#, labDate.Text & " " & txtAttendanceIn.Text)
        If txtAttendanceOut.Text = "__:__" Or txtAttendanceOut.Text.Length = 0 Then

        Else
            objEmployeeAttendance.AttendanceOut = IIf(txtAttendanceOut.Text = "", #1/1/1900#, labDate.Text & " " & txtAttendanceOut.Text)
        End If

        objEmployeeAttendance.AbsenceTypeId = DropDownValue(ddAbsenceType)
    End Sub
    Private Sub SaveValuesEmployeeAttendance()
        Try
            objEmployeeAttendances.Save(objEmployeeAttendance, False, True)
        Catch tex As TSException
            Session("ses_objException") = tex
            Response.Redirect("ErrorPage.aspx")
        End Try

    End Sub

    Private Function DropDownValue(ByRef dd As DropDownList) As Guid
        Dim ddvalue As New Guid
        If dd.Items.Count > 0 Then
            ddvalue = New Guid(dd.SelectedItem.Value)
        End If
        Return ddvalue
    End Function
#Region "Export File"
    Private Sub btnWord_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnWord.Click

        Dim objResponse As HttpResponse = HttpContext.Current.Response
        objResponse.Clear()
        objResponse.Charset = ""
        objResponse.ContentType = "application/vnd.ms-word "
        objResponse.AddHeader("content-disposition", "attachment;filename=GridViewExport.doc")

        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)
                'To Export all pages
                Dim grdDataGrid As New DataGrid
                Try
                    grdDataGrid.DataSource = objEmployeeAttendances.GetEmployeeAttendanceDataTable(True, "", ddEmployee.SelectedValue, labDate.Text, #1/1/1900#, #1/1/1900#, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", strFieldWithoutIdEmployeeAttendance, strJoinEmployeeAttendance)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    objResponse.Redirect("ErrorPage.aspx")
                End Try
                grdDataGrid.DataBind()
                grdDataGrid.RenderControl(hw)
                objResponse.Write(sw.ToString())
                objResponse.End()
            End Using
        End Using
    End Sub

    Private Sub btnExcel_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnExcel.Click

        Dim objResponse As HttpResponse = HttpContext.Current.Response
        objResponse.Clear()
        objResponse.Charset = ""
        objResponse.ContentType = "application/vnd.ms-excel"
        objResponse.AddHeader("Content-Disposition", "attachment;filename=GridViewExport.xls")
        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)

                'To Export all pages
                Dim grdDataGrid As New DataGrid
                Try
                    grdDataGrid.DataSource = objEmployeeAttendances.GetEmployeeAttendanceDataTable(True, "", ddEmployee.SelectedValue, labDate.Text, #1/1/1900#, #1/1/1900#, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", strFieldWithoutIdEmployeeAttendance, strJoinEmployeeAttendance)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    objResponse.Redirect("ErrorPage.aspx")
                End Try
                grdDataGrid.DataBind()
                grdDataGrid.RenderControl(hw)
                objResponse.Write(sw.ToString())
                objResponse.End()
            End Using
        End Using
    End Sub

    Private Sub btnPDF_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnPDF.Click


        Dim objResponse As HttpResponse = HttpContext.Current.Response
        objResponse.Clear()
        objResponse.Charset = ""
        objResponse.ContentType = "application/pdf"
        objResponse.AddHeader("content-disposition", "attachment;filename=GridViewExport.pdf")

        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)
                'To Export all pages
                Dim grdDataGrid As New DataGrid
                Try
                    grdDataGrid.DataSource = objEmployeeAttendances.GetEmployeeAttendanceDataTable(True, "", ddEmployee.SelectedValue, labDate.Text, #1/1/1900#, #1/1/1900#, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", strFieldWithoutIdEmployeeAttendance, strJoinEmployeeAttendance)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    objResponse.Redirect("ErrorPage.aspx")
                End Try
                grdDataGrid.DataBind()
                grdDataGrid.RenderControl(hw)
                Dim sr As New StringReader(sw.ToString())
                Dim pdfDoc As New iTextSharp.text.Document(iTextSharp.text.PageSize.A4, 10.0F, 10.0F, 10.0F, 0.0F)
                Dim htmlparser As New iTextSharp.text.html.simpleparser.HTMLWorker(pdfDoc)
                iTextSharp.text.pdf.PdfWriter.GetInstance(pdfDoc, objResponse.OutputStream)
                pdfDoc.Open()
                htmlparser.Parse(sr)
                pdfDoc.Close()
                objResponse.End()
            End Using
        End Using
    End Sub

    Private Sub btnCSV_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnCSV.Click

        Response.Clear()
        Response.Buffer = True
        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.csv")
        Response.Charset = ""
        Response.ContentType = "application/text "

        Dim dt As New DataTable()

        Dim sb As New StringBuilder()
        Try
            dt = objEmployeeAttendances.GetEmployeeAttendanceDataTable(True, "", ddEmployee.SelectedValue, labDate.Text, #1/1/1900#, #1/1/1900#, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", strFieldWithoutIdEmployeeAttendance, strJoinEmployeeAttendance)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        For k As Integer = 0 To dt.Columns.Count - 1
            'add separator
            sb.Append(dt.Columns(k).ColumnName + ",")
        Next
        'append new line
        sb.Append(vbCr & vbLf)
        For i As Integer = 0 To dt.Rows.Count - 1
            For k As Integer = 0 To dt.Columns.Count - 1
                'add separator
                sb.Append("""" & dt.Rows(i)(k).ToString().Replace("""", """""") & """,")
            Next
            'append new line
            sb.Append(vbCr & vbLf)
        Next

        Response.Output.Write(sb.ToString())
        Response.Flush()
        Response.[End]()
    End Sub

#End Region

End Class
