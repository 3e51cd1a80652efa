Imports System.IO
Imports System.Text
Imports System.Data
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html
Imports iTextSharp.text.html.simpleparser


''' <summary>
''' Lists every role with a checkbox for one employee, named by the EmployeeId query string, saves
''' the ticked roles for that employee, and exports the role list as Word, Excel, PDF or CSV.
''' Page_Load first requires a session object and an employee whose AccountId matches the signed-in
''' employee's account, then fills the header, navigation and menu controls and binds the grid on
''' first load. Sorting and searching both reload the role table into the shared dt field and bind a
''' DataView over it, with sort state kept in ViewState. Every load or save failure is stored in
''' Session before redirecting to ErrorPage.aspx.
''' </summary>
Public Class EmployeeRoles
    Inherits System.Web.UI.Page

    Dim objEmployeeRole As New TTS.EmployeeRole
    ''' <summary>
    ''' Shared by the update loop, IsMappedWithRole and SaveValues for every employee-role lookup
    ''' and save.
    ''' </summary>
    Dim objEmployeeRoles As New TTS.EmployeeRoles
    Dim objEmployee As New TTS.Employee
    Dim objEmployees As New TTS.Employees
    Dim objRole As New TTS.Role
    Dim objRoles As New TTS.Roles
    ''' <summary>
    ''' Set on every request in Page_Load, including postbacks, because the update and lookup
    ''' methods build Guids and queries from it.
    ''' </summary>
    Dim strEmployeeId As String = ""
    ''' <summary>
    ''' Overwritten by DataGrid and by both BindGrid overloads, so it only ever holds the most
    ''' recently loaded role table.
    ''' </summary>
    Dim dt As New DataTable
    ''' <summary>
    ''' Includes RoleId, which imgupdate_Click reads back from each row's lblRoleId label; the
    ''' exports use strFieldWithoutId so the id column stays out of downloaded files.
    ''' </summary>
    Dim strField() As String = {"RoleId", "Abreviation", "Name", "LDAPRole"}
    Dim strFieldWithoutId() As String = {"Abreviation", "Name", "LDAPRole"}

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Session("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If

        ' An empty or missing id ends the request here, so the code below can assume a non-empty
        ' id.
        strEmployeeId = Request.QueryString("EmployeeId")
        ''If the querystring is empty then deny access
        If String.IsNullOrEmpty(strEmployeeId) Then
            Response.Write("You are not authorized to view this page.")
            Response.End()
        End If

        Try
            objEmployee = objEmployees.GetById(strEmployeeId)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ' Only employees in the same account as the signed-in employee may be viewed; any other
        ' account gets the refusal text and the request ends.
        If objEmployee.AccountId <> New Guid(Session("ses_objEmployee").AccountId.ToString) Then
            Response.Write("You are not authorized to view this page.")
            Response.End()
        End If
        ' Runs on postbacks as well, so the header keeps showing the employee's name after a sort,
        ' search or update.
        LoadTag()
        ' Registered on every request so the client-side table setup runs again after each
        ' postback redraws the grid.
        ScriptManager.RegisterClientScriptBlock(Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)

        ' On postbacks the navigation, menu and grid keep their state, so they are filled only on
        ' the first request.
        If Not IsPostBack Then
            Dim tagNavigation1 As UserControl = CType(Page.FindControl("tagNavigation"), UserControl)
            With CType(tagNavigation1, NavigationTag)
                .AddLink("Employees", "Employees.aspx")
                .AddLink("Employee Roles", "EmployeeRoles.aspx?EmployeeId=" & strEmployeeId)
            End With

            Dim tagMenu1 As UserControl = CType(Page.FindControl("tagMenu"), UserControl)
            With CType(tagMenu1, MenuTag)
                .strMenuId = "f07577ad-5e6d-49cc-a2e8-c4545860786f"
                .strMenuItem = "Employee"
            End With
            DataGrid()
        End If
    End Sub


    Private Sub LoadTag()
        ''Loading StartTags
        Dim tagStartTags As UserControl = CType(Page.FindControl("tagStartTags"), UserControl)
        With CType(tagStartTags, StartTags)
            .SetFilePrivileges()
        End With

        Dim tagHeader1 As UserControl = CType(Page.FindControl("tagHeader"), UserControl)
        With CType(tagHeader1, HeaderTag)
            .strHeader = objEmployee.FullName & " - Roles"
        End With

        Dim tagFormC1 As UserControl = CType(Page.FindControl("tagFormC"), UserControl)
        With CType(tagFormC1, FormTagC)
            .strHeader = objEmployee.FullName & " - Roles"

        End With
    End Sub

    Private Sub DataGrid()
        Try
            dt = objRoles.GetRoleDataTable("", "", "", "", False, strField, Nothing, True, False)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        ''DataGrid binding
        Grd.DataSource = dt
        Grd.DataBind()

        ' With no roles the grid renders nothing, so the label is shown in its place.
        If dt.Rows.Count <= 0 Then
            lblNoRecordMessage.Visible = True
            lblNoRecordMessage.Text = "<br/>(No Role found)"

        End If
    End Sub

    Private Sub Grd_Sorting(sender As Object, e As GridViewSortEventArgs) Handles Grd.Sorting
        ' Clicking the same column again flips the direction; a new column always starts
        ' ascending. Example: Name clicked once gives "Name ASC", clicked again "Name DESC". The
        ' leading space in " ASC" and " DESC" lets BindGrid append them straight to the column
        ' name.
        If ViewState("sortExpr") = e.SortExpression Then
            If ViewState("sortExprType") IsNot Nothing Then
                If ViewState("sortExprType") = " DESC" Then
                    ViewState("sortExprType") = " ASC"
                ElseIf ViewState("sortExprType") = " ASC" Then
                    ViewState("sortExprType") = " DESC"
                End If
            End If
        Else
            ViewState("sortExprType") = " ASC"
        End If
        ViewState("sortExpr") = e.SortExpression
        Grd.DataSource = BindGrid()
        Grd.DataBind()
        ' BindGrid without arguments returns the full, unfiltered list, so the search box is
        ' cleared to match what the grid now shows.
        txtSearch.Text = ""
    End Sub

    ''' <summary>
    ''' Reloads the role table and applies the stored sort; without a stored sort the table's
    ''' default view keeps its loaded order.
    ''' </summary>
    Private Function BindGrid() As DataView
        Dim dv As New DataView
        Try
            dt = objRoles.GetRoleDataTable("", "", "", "", False, strField, Nothing, True, False)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        If ViewState("sortExpr") IsNot Nothing Then
            dv = New DataView
            dv.Table = dt
            dv.Sort = ViewState("sortExpr") & ViewState("sortExprType")
            Return dv
        Else
            Return dt.DefaultView
        End If
    End Function

    ''' <summary>
    ''' Reloads the role table and filters it on the search text across Abreviation, Name and
    ''' LDAPRole, dropping any stored sort.
    ''' </summary>
    Private Function BindGrid(ByVal strSearch As String) As DataView
        Dim dv As New DataView
        Try
            dt = objRoles.GetRoleDataTable("", "", "", "", False, strField, Nothing, True, False)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        ''Code to filter value from gridview by searching
        dv = New DataView
        dv.Table = dt
        dv.Sort = String.Empty
        ' Wraps [, ], * and % in brackets so DataView LIKE treats them literally, and doubles
        ' single quotes so the text cannot end the filter string. Example: "50%" becomes "50[%]",
        ' "O'Neil" becomes "O''Neil".
        Dim strEscaped As String = Regex.Replace(strSearch, "[\[\]\*%]", "[$0]").Replace("'", "''")
        dv.RowFilter = "Abreviation LIKE '%" & strEscaped & "%' Or Name  LIKE '%" & strEscaped & "%' Or LDAPRole LIKE '%" & strEscaped & "%'"
        Return dv
    End Function

    ''Code to filter the gridview......
    Private Sub btnSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        Dim strSearch As String = txtSearch.Text.ToString()
        ' An empty box falls back to the full list with the current sort.
        If strSearch.Length > 0 Then
            Grd.DataSource = BindGrid(strSearch)
        Else
            Grd.DataSource = BindGrid()
        End If

        Grd.DataBind()
    End Sub

    ''' <summary>
    ''' Works row by row over the rows currently bound, so a filtered grid updates only the visible
    ''' roles.
    ''' </summary>
    Private Sub imgupdate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles imgupdate.Click
        Dim arrRecords As New ArrayList
        Dim i As Integer = 0

        For i = 0 To Grd.Rows.Count - 1
            Dim strRoleId = CType(Grd.Rows(i).FindControl("lblRoleId"), Label).Text
            ' Looks up an existing mapping for this employee, role and signed-in account; only the
            ' first match is used.
            arrRecords = objEmployeeRoles.GetEmployeeRoles("", strEmployeeId, strRoleId, Session("ses_objEmployee").AccountId.ToString, "", "", "")
            Dim blnStatus As Boolean = CType(Grd.Rows(i).FindControl("chkEmployeeRoles"), CheckBox).Checked
            If arrRecords.Count > 0 Then
                objEmployeeRole = arrRecords.Item(0)
            Else
                objEmployeeRole = New TTS.EmployeeRole
            End If

            ''If status in not checked -> inactive
            If arrRecords.Count > 0 And blnStatus = False Then
                objEmployeeRoles.SetStatusGUID(objEmployeeRole.EmployeeRoleId.ToString(), "30c0ecbb-ef4c-405f-96c1-e18f5be92439")
                ''If Status is checked -> active
            ElseIf blnStatus = True Then
                objEmployeeRole.EmployeeId = New Guid(strEmployeeId)
                objEmployeeRole.RoleId = New Guid(strRoleId)
                objEmployeeRole.AccountId = New Guid(Session("ses_objEmployee").AccountId.ToString)
                Try
                    objEmployeeRole = objEmployeeRoles.Save(objEmployeeRole, True, True)
                Catch tsx As TTS.TSException
                    Session("ses_objException") = tsx
                    ' The redirect ends the request mid-loop, so rows processed before the failure
                    ' stay saved and later rows are skipped.
                    Response.Redirect("ErrorPage.aspx")
                End Try
            End If
        Next

        Response.Redirect("Employees.aspx")
    End Sub

    Private Sub SaveValues()
        ''Saving of values
        Try
            ' Saves whatever the shared objEmployeeRole field holds at the time of the call.
            objEmployeeRoles.Save(objEmployeeRole, False, True)
        Catch tsx As TTS.TSException
            Session("ses_objException") = tsx
            Response.Redirect("ErrorPage.aspx")
        End Try

    End Sub

    ''' <summary>
    ''' Returns true when any mapping exists for this employee, the given id and the signed-in
    ''' account; the id is passed in the same position as the role id in imgupdate_Click.
    ''' </summary>
    Public Function IsMappedWithRole(ByVal strEmployeeRoleIdToSearch As Guid) As Boolean
        If objEmployeeRoles.GetEmployeeRoles("", strEmployeeId, strEmployeeRoleIdToSearch.ToString, Session("ses_objEmployee").AccountId.ToString, "", "", "").Count > 0 Then
            Return True
        Else
            Return False
        End If

    End Function

    Private Sub btnback_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnback.Click
        Response.Redirect("Employees.aspx")
    End Sub

    Private Sub btnWord_Click(sender As Object, e As ImageClickEventArgs) Handles btnWord.Click
        ' Shadows the page's Response property with the current context's response, the same
        ' object for this request.
        Dim Response As System.Web.HttpResponse = System.Web.HttpContext.Current.Response

        Response.Clear()
        Response.Charset = ""
        Response.ContentType = "application/vnd.ms-word "

        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.doc")

        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)
                ' Renders a fresh DataGrid instead of Grd so the export ignores paging, sorting,
                ' searching and the checkbox column.
                Dim dg As New DataGrid()
                Try
                    dg.DataSource = objRoles.GetRoleDataTable("", "", "", "", False, strFieldWithoutId, Nothing, False, False)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    Response.Redirect("ErrorPage.aspx")
                End Try
                dg.DataBind()
                dg.RenderControl(hw)
                Response.Write(sw.ToString())
                ' Ends the request so the page's own markup is not appended to the downloaded
                ' file.
                Response.[End]()
            End Using
        End Using

        Exit Sub
    End Sub

    Private Sub btnExcel_Click(sender As Object, e As ImageClickEventArgs) Handles btnExcel.Click
        Dim Response As System.Web.HttpResponse = System.Web.HttpContext.Current.Response

        Response.Clear()
        Response.Charset = ""
        ' Excel opens the rendered HTML table; the bytes are HTML, not a native workbook.
        Response.ContentType = "application/vnd.ms-excel"

        Response.AddHeader("Content-Disposition", "attachment;filename=GridViewExport.xls")

        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)
                Dim dg As New DataGrid()
                Try
                    dg.DataSource = objRoles.GetRoleDataTable("", "", "", "", False, strFieldWithoutId, Nothing, False, False)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    Response.Redirect("ErrorPage.aspx")
                End Try
                dg.DataBind()
                dg.RenderControl(hw)
                Response.Write(sw.ToString())
                Response.[End]()
            End Using
        End Using

        Exit Sub
    End Sub

    Private Sub btnPDF_Click(sender As Object, e As ImageClickEventArgs) Handles btnPDF.Click
        Dim Response As System.Web.HttpResponse = System.Web.HttpContext.Current.Response

        Response.Clear()
        Response.Charset = ""
        Response.ContentType = "application/pdf"

        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.pdf")

        Using sw As New System.IO.StringWriter()
            Using hw As New HtmlTextWriter(sw)
                Dim dg As New DataGrid()
                Try
                    dg.DataSource = objRoles.GetRoleDataTable("", "", "", "", False, strFieldWithoutId, Nothing, False, False)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    Response.Redirect("ErrorPage.aspx")
                End Try
                dg.DataBind()
                dg.RenderControl(hw)

                ' The DataGrid's HTML is parsed by HTMLWorker into an A4 document with 10-point
                ' left, right and top margins and no bottom margin.
                Dim sr As New StringReader(sw.ToString())
                Dim pdfDoc As New Document(PageSize.A4, 10.0F, 10.0F, 10.0F, 0.0F)
                Dim htmlparser As New HTMLWorker(pdfDoc)
                ' The writer must be attached before Open so the parsed content streams to the
                ' response; Close completes the PDF and must come before End.
                PdfWriter.GetInstance(pdfDoc, Response.OutputStream)
                pdfDoc.Open()
                htmlparser.Parse(sr)
                pdfDoc.Close()
                Response.[End]()

            End Using
        End Using

        Exit Sub
    End Sub

    Private Sub btnCSV_Click(sender As Object, e As ImageClickEventArgs) Handles btnCSV.Click
        Response.Clear()
        Response.Buffer = True
        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.csv")
        Response.Charset = ""
        Response.ContentType = "application/text "

        Dim dt As New DataTable()
        Try
            dt = objRoles.GetRoleDataTable("", "", "", "", False, strFieldWithoutId, Nothing, False, False)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        Dim sb As New StringBuilder()
        ' Header names are written unquoted, and every field, header included, is followed by a
        ' comma, so each line ends with a trailing comma before CRLF.
        For k As Integer = 0 To dt.Columns.Count - 1
            sb.Append(dt.Columns(k).ColumnName & ",")
        Next
        sb.Append(vbCr & vbLf)
        For i As Integer = 0 To dt.Rows.Count - 1
            For k As Integer = 0 To dt.Columns.Count - 1
                ' Each cell is quoted, so commas and line breaks inside values stay within one
                ' field.
                sb.Append(CsvQuote(dt.Rows(i)(k).ToString()) & ",")
            Next
            sb.Append(vbCr & vbLf)
        Next
        Response.Output.Write(sb.ToString())
        Response.Flush()
        Response.[End]()
    End Sub

    Private Function CsvQuote(ByVal strValue As String) As String
        ' Doubles embedded quotes, then wraps the value in quotes. Example: He said "hi" becomes
        ' "He said ""hi""".
        Return """" & strValue.Replace("""", """""") & """"
    End Function
End Class
