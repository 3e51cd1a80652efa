' Streams clients, employees or time entries for the signed-in account as a downloadable
' tab-delimited IIF text file. Each routine clears the response, sets an attachment header and
' content type, and loads a DataTable filtered by Session("ses_objEmployee").AccountId. It then
' writes a header line made of "!" plus a record keyword and the column names, followed by one
' line per row that starts with the same keyword. If loading fails, the exception is stored in
' Session("ses_objException") and the browser is sent to ErrorPage.aspx. Response.End finishes the
' request so that no page markup follows the file content.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.WebControls.WebControl
Imports System.Drawing
Imports System.Security.Cryptography
Imports Encryption
Imports TTS
Imports System.Text
Imports iTextSharp.text.pdf
Imports iTextSharp.text

Partial Public Class AccountImportExport
    Inherits System.Web.UI.Page

#Region "Page controllers-"
    ''' <summary>
    ''' Builds the client file under the CUST keyword, and its header fields come from the SQL
    ''' aliases below. ClientName is selected twice, once as NAME and once as COMPANYNAME, so both
    ''' fields carry the same text.
    ''' </summary>
    Private Sub Export_IIF_Client()
        Response.Clear()
        Response.Buffer = True
        Response.AddHeader("content-disposition", "attachment;filename=Clients.iif")
        Response.Charset = ""
        Response.ContentType = "application/vnd.shana.informed.interchange"


        Dim dt As DataTable
        Dim objClient As New Clients
        Dim sb As System.Text.StringBuilder
        ' The alias order sets the field order in both the header and the data lines, so adding an
        ' entry here adds a matching field to each of them.
        Dim strSelectColumns() As String = {"tblClient.ClientName as NAME", "tblClient.Id as REFNUM", "tblClient.ClientName as COMPANYNAME", "tblClient.EmailAddress AS EMAIL", "tblClient.Address1 AS BADDR1", "tblClient.Address2 AS BADDR2", "tblClient.Telephone1 AS PHONE1", "tblClient.Telephone2 AS PHONE2", "tblClient.Fax AS FAXNUM", "tblClient.Description as NOTEPAD"}
        Dim strJoin() As String = {""}
        dt = New DataTable
        sb = New System.Text.StringBuilder
        Try
            ' Apart from the account id and the column lists, every argument is an empty string, a
            ' zero or #1/1/1900#.
            dt = objClient.GetClientDataTable(True, String.Empty, 0, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, 0, String.Empty, String.Empty, String.Empty, #1/1/1900#, #1/1/1900#, String.Empty, #1/1/1900#, String.Empty, Session("ses_objEmployee").AccountId.ToString, String.Empty, String.Empty, String.Empty, strSelectColumns, strJoin, String.Empty)
        Catch ex As Exception
            Session("ses_objException") = ex
            ' Response.Redirect ends the response by default, so the writing code below does not
            ' run after a failed load.
            Response.Redirect("ErrorPage.aspx")
        End Try

        ' For columns NAME and EMAIL, the header line becomes "!CUST", tab, "NAME", tab, "EMAIL",
        ' then CR LF.
        sb.Append("!CUST" + vbTab)

        Dim i, j, k As Integer
        For i = 0 To dt.Columns.Count - 1
            ' The last column gets no trailing tab, so each line has exactly as many fields as the
            ' header.
            If i = dt.Columns.Count - 1 Then
                sb.Append(dt.Columns(i).ColumnName)
            Else
                sb.Append(dt.Columns(i).ColumnName + vbTab)
            End If
        Next
        sb.Append(vbCr + vbLf)
        For j = 0 To dt.Rows.Count - 1
            sb.Append("CUST" + vbTab)
            For k = 0 To dt.Columns.Count - 1
                If k = dt.Columns.Count - 1 Then
                    ' Tabs, CR and LF inside a value are replaced by spaces, so "12 Main" CR LF
                    ' "Suite 4" becomes "12 Main  Suite 4" and the record stays on one line. A
                    ' DBNull value writes as an empty field.
                    sb.Append(dt.Rows(j)(k).ToString().Replace(vbTab, " ").Replace(vbCr, " ").Replace(vbLf, " "))
                Else
                    sb.Append(dt.Rows(j)(k).ToString().Replace(vbTab, " ").Replace(vbCr, " ").Replace(vbLf, " ") + vbTab)
                End If
            Next
            sb.Append(vbCr + vbLf)
        Next j

        Response.Output.Write(sb.ToString())
        Response.Flush()
        ' Ending here keeps the page's own HTML out of the download.
        Response.End()

    End Sub

    ''' <summary>
    ''' Uses the same layout as the client export, with the EMP keyword. Response.Buffer and Charset
    ''' are left at their defaults here.
    ''' </summary>
    Private Sub Export_IIF_Employee()
        Response.Clear()
        Response.AddHeader("content-disposition", "attachment;filename=Employees.iif")
        Response.ContentType = "application/vnd.shana.informed.interchange"

        Dim dt As DataTable
        Dim objEmployee As New Employees
        Dim sb As System.Text.StringBuilder
        ' NAME is built in SQL, and the middle initial plus a space is added only when it is not
        ' empty. "Ann", "", "Lee" gives "Ann Lee", while "Ann", "B", "Lee" gives "Ann B Lee".
        Dim strSelectColumns() As String = {"tblEmployee.FirstName + ' ' + ISNULL(NULLIF(tblEmployee.MiddleInitial, '') + ' ', '') + tblEmployee.LastName AS NAME", "tblEmployee.FirstName AS FIRSTNAME", "tblEmployee.MiddleInitial AS MIDINIT", "tblEmployee.LastName AS LASTNAME", "tblEmployee.EmailAddress AS EMAIL", "tblEmployee.Address1 AS ADDR1", "tblEmployee.CellPhone as PHONE1", "tblEmployee.WorkPhoneNo as PHONE2"}
        Dim strJoin() As String = {""}
        dt = New DataTable
        sb = New System.Text.StringBuilder
        Try
            ' Passes mostly empty strings, zeros, False and #1/1/1900# dates. The account id and
            ' the column lists are the meaningful inputs.
            dt = objEmployee.GetEmployeeDataTable(True, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, #1/1/1900#, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, Session("ses_objEmployee").AccountId.ToString, 0, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, #1/1/1900#, #1/1/1900#, False, String.Empty, String.Empty, String.Empty, 0, String.Empty, 0, #1/1/1900#, #1/1/1900#, String.Empty, False, String.Empty, String.Empty, String.Empty, #1/1/1900#, String.Empty, #1/1/1900#, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, strSelectColumns, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        sb.Append("!EMP" + vbTab)

        Dim i, j, k As Integer
        For i = 0 To dt.Columns.Count - 1
            If i = dt.Columns.Count - 1 Then
                sb.Append(dt.Columns(i).ColumnName)
            Else
                sb.Append(dt.Columns(i).ColumnName + vbTab)
            End If
        Next
        sb.Append(vbCr + vbLf)
        For j = 0 To dt.Rows.Count - 1
            sb.Append("EMP" + vbTab)
            For k = 0 To dt.Columns.Count - 1
                If k = dt.Columns.Count - 1 Then
                    sb.Append(dt.Rows(j)(k).ToString().Replace(vbTab, " ").Replace(vbCr, " ").Replace(vbLf, " "))
                Else
                    sb.Append(dt.Rows(j)(k).ToString().Replace(vbTab, " ").Replace(vbCr, " ").Replace(vbLf, " ") + vbTab)
                End If
            Next
            sb.Append(vbCr + vbLf)
        Next j

        Response.Output.Write(sb.ToString())
        Response.Flush()
        Response.End()
    End Sub

    ''' <summary>
    ''' Writes TIMEACT records filtered by the selected employee, project, billing type, approval
    ''' type and date range on the page.
    ''' </summary>
    Private Sub Export_IIF_TimeEntry()
        Response.Clear()
        Response.Buffer = True
        Response.AddHeader("content-disposition", "attachment;filename=TimeEntry.iif")
        Response.Charset = ""
        Response.ContentType = "application/vnd.shana.informed.interchange"

        Dim objTimesheet As New Timesheets
        Dim strApprovalType, strbilling As String
        strbilling = radBillingType.SelectedValue
        strApprovalType = radApprovalType.SelectedValue


        Dim strEmployeeId As String = ddEmployee.SelectedValue
        Dim strProjectId As String = ddProject.SelectedValue
        Dim dt As New DataTable
        Dim sb As New System.Text.StringBuilder
        Try
            ' Convert.ToDateTime throws on date text it cannot parse, and because the call sits
            ' inside the Try, bad dates lead to the error page.
            dt = objTimesheet.GetTimesheetDataTableForIIFExport(strEmployeeId, strProjectId, Convert.ToDateTime(txtStartDate.Text), Convert.ToDateTime(txtDueDate.Text), strbilling, strApprovalType, Session("ses_objEmployee").AccountId.ToString)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        ' The header fields here are whatever columns the timesheet query returns, since no column
        ' list is passed.
        sb.Append("!TIMEACT" + vbTab)

        Dim i, j, k As Integer
        For i = 0 To dt.Columns.Count - 1
            If i = dt.Columns.Count - 1 Then
                sb.Append(dt.Columns(i).ColumnName)
            Else
                sb.Append(dt.Columns(i).ColumnName + vbTab)
            End If
        Next
        sb.Append(vbCr + vbLf)
        For j = 0 To dt.Rows.Count - 1
            sb.Append("TIMEACT" + vbTab)
            For k = 0 To dt.Columns.Count - 1
                If k = dt.Columns.Count - 1 Then
                    sb.Append(dt.Rows(j)(k).ToString().Replace(vbTab, " ").Replace(vbCr, " ").Replace(vbLf, " "))
                Else
                    sb.Append(dt.Rows(j)(k).ToString().Replace(vbTab, " ").Replace(vbCr, " ").Replace(vbLf, " ") + vbTab)
                End If
            Next
            ' Each record ends with CR LF, the same as the header line.
            sb.Append(vbCr + vbLf)
        Next j

        Response.Output.Write(sb.ToString())
        Response.Flush()
        Response.End()
    End Sub
#End Region

End Class
