' Streams expense or time entries out as CSV downloads, and imports clients and departments from
' uploaded spreadsheet or CSV files. The exports fetch a DataTable from TTS data objects, filtered
' by the page's date, employee and other controls. They write a header line of column names, then
' each row with quote escaping, and end the response so only CSV text is sent. The imports save
' the upload under a random name in the configured folder and read it row by row. Each row becomes
' a TTS.Client or TTS.Department, stamped with the session employee's account, creator and
' time-zone-adjusted time, saved through objClients or objDepartments, and the file is deleted
' afterwards.
Imports System.Configuration

Partial Public Class AccountImportExport
    Inherits System.Web.UI.Page

#Region " Export CSV "
    ''' <summary>
    ''' Export_CSV_ExpenseEntry
    ''' </summary>
    Private Sub Export_CSV_ExpenseEntry()
        ' Clear drops anything already buffered for the page, and Buffer holds output until the
        ' explicit Flush, so the download contains only the CSV text written below.
        Response.Clear()
        Response.Buffer = True
        ' An attachment disposition makes the browser save the response as a file rather than
        ' display it.
        Response.AddHeader("content-disposition", "attachment;filename=ExpenseEntry.csv") 'file name 
        Response.Charset = ""
        Response.ContentType = "text/csv " 'file type 

        Dim dt As DataTable
        Dim objExpense As New TTS.AccountExpenses
        Dim sb As System.Text.StringBuilder
        Dim columns(), tables() As String

        Dim i, j As Integer
        ' Each entry is a SQL select expression whose alias or column name becomes the DataTable
        ' column name, and so the CSV header. CONVERT style 107 gives "Mon dd, yyyy" text, and
        ' LEFT keeps its first 12 characters. Because that text contains a comma, the quoting step
        ' below wraps these date fields in double quotes.
        columns =
            {"tblEmployee.FirstName + ' ' + tblEmployee.LastName AS EmployeeName",
              "tblProject.ProjectName",
              "tblExpense.Name as ExpenseName",
              "tblExpenseType.Name as ExpenseType",
              "tblAccountExpenseDetail.Amount",
              "tblClient.ClientName",
              "tblAccountExpenseDetail.Description",
              "tblAccountExpenseDetail.Billable",
             "tblAccountExpenseDetail.Reimburse",
              "tblCurrency.Name as Currency",
              "tblAccountExpenseDetail.TaxAmount",
              "tblAccountExpenseDetail.NetAmount",
              "tblAccountExpenseDetail.Quantity",
              "tblPaymentMethod.Name as PaymentMethod",
              "tblTaxZone.Name as TaxZone",
              "LEFT(CONVERT(VARCHAR,tblAccountExpenseDetail.ExpenseEntryDate, 107), 12) as ExpenseEntryDate",
              "tblAccountExpense.Description as ExpenseDescription",
            "LEFT(CONVERT(VARCHAR,tblAccountExpense.ExpenseDate, 107), 12) as ExpenseDate",
              "tblStatus.Name as Status"}
        ' Joins hang off tblAccountExpense. The inner join keeps only expenses that have detail
        ' lines and yields one output row per detail line. The left outer joins let a missing
        ' lookup leave its column null, which is written as an empty field.
        tables =
            {"INNER JOIN tblAccountExpenseDetail on tblAccountExpense.AccountExpenseId = tblAccountExpenseDetail.AccountExpenseId",
            "LEFT OUTER JOIN tblEmployee on tblAccountExpense.EmployeeId = tblEmployee.EmployeeId",
            "LEFT OUTER JOIN tblProject on tblAccountExpenseDetail.ProjectId = tblProject.ProjectId",
            "LEFT OUTER JOIN tblExpense on tblAccountExpenseDetail.ExpenseId = tblExpense.ExpenseId",
            "LEFT OUTER JOIN tblExpenseType on tblExpense.ExpenseTypeId = tblExpenseType.ExpenseTypeId",
            "LEFT OUTER JOIN tblClient on tblAccountExpenseDetail.ClientId = tblClient.ClientId",
            "LEFT OUTER JOIN tblCurrency on tblAccountExpenseDetail.CurrencyId = tblCurrency.CurrencyId",
            "LEFT OUTER JOIN tblPaymentMethod on tblAccountExpenseDetail.PaymentMethodId = tblPaymentMethod.PaymentMethodId",
            "LEFT OUTER JOIN tblTaxZone on tblAccountExpenseDetail.TaxZoneId = tblTaxZone.TaxZoneId",
            "LEFT OUTER JOIN tblStatus on tblAccountExpense.StatusId = tblStatus.StatusId"}

        dt = New DataTable()
        sb = New System.Text.StringBuilder()
        Try
            ' The two calls differ only in the third argument: this dropdown value sends an empty
            ' employee filter, and any other value sends the selected id. Both limit rows to the
            ' session employee's AccountId and the start and due dates. Convert.ToDateTime throws
            ' on unparseable text, which lands in the Catch.
            If ddEmployee.SelectedValue = "00000000-0000-0000-0000-000000000000" Then
                dt = objExpense.GetAccountExpenseDataTableForCSVExport(
                    True,
                    "", "",
                       "", Convert.ToDateTime(txtStartDate.Text), Convert.ToDateTime(txtDueDate.Text),
                       "", 0.0D, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString,
                "", "", "", "", columns, tables)
            Else
                dt = objExpense.GetAccountExpenseDataTableForCSVExport(
                    True,
                    "", ddEmployee.SelectedValue,
                       "", Convert.ToDateTime(txtStartDate.Text), Convert.ToDateTime(txtDueDate.Text),
                       "", 0.0D, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString,
                "", "", "", "", columns, tables)
            End If
        Catch ex As Exception
            ' The exception is kept in session for ErrorPage.aspx. Redirect with only a URL ends
            ' the response, so the CSV-writing loops are not reached after a failure.
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        ' Header line: each column name is followed by a comma, then the final comma is removed
        ' and CRLF appended, so columns A, B, C give "A,B,C" and a line break.
        For k = 0 To dt.Columns.Count - 1
            sb.Append(dt.Columns(k).ColumnName + ","c)
        Next
        sb = sb.Remove(sb.Length - 1, 1)
        sb.Append(vbCr & vbLf)

        For i = 0 To dt.Rows.Count - 1
            For j = 0 To dt.Columns.Count - 1
                Dim strTemp As String
                strTemp = dt.Rows(i)(j).ToString()
                ' Escaping order matters: embedded double quotes are doubled first, then a field
                ' holding a comma or newline is wrapped in quotes. Example: Smith, "Jr" becomes
                ' Smith, ""Jr"" and then "Smith, ""Jr""". A value with quotes but no comma or
                ' newline is doubled and not wrapped.
                If strTemp.Contains(""""c) Then
                    strTemp = strTemp.Replace("""", """""")
                End If
                If strTemp.Contains(","c) Then
                    strTemp = String.Format("""{0}""", strTemp)
                End If
                If strTemp.Contains(Environment.NewLine) Then
                    strTemp = String.Format("""{0}""", strTemp)
                End If
                sb.Append(strTemp + ","c)
            Next
            ' Same trailing-comma removal and CRLF as the header, once per data row.
            sb = sb.Remove(sb.Length - 1, 1)
            sb.Append(vbCr & vbLf)
        Next
        ' Flush sends the buffered CSV, and End stops the page lifecycle so no page markup is
        ' appended to the file.
        Response.Output.Write(sb.ToString())
        Response.Flush()
        Response.[End]()
    End Sub

    ''' <summary>
    ''' Export_CSV_TimeEntry
    ''' </summary>
    Private Sub Export_CSV_TimeEntry()

        Response.Clear()
        Response.Buffer = True
        Response.AddHeader("content-disposition", "attachment;filename=TimeEntry.csv") 'file name 
        Response.Charset = ""
        Response.ContentType = "text/csv " 'file type 

        Dim objTimesheet As New TTS.Timesheets
        Dim billingType, approvalType, employeeId, projectId As String
        ' The filters are the SelectedValue strings of the radio lists and dropdowns, handed
        ' unchanged to GetTimesheetDataTableForCSVExport with the date range and session
        ' AccountId. Unlike the expense export, no dropdown value is treated specially.
        billingType = radBillingType.SelectedValue
        approvalType = radApprovalType.SelectedValue
        employeeId = ddEmployee.SelectedValue
        projectId = ddProject.SelectedValue


        Dim dt As DataTable
        dt = New DataTable()
        Dim sb As New System.Text.StringBuilder()
        Try
            ' Column names come from the DataTable the timesheet object returns, so the header
            ' names are whatever it carries. Date-conversion and query failures are caught and
            ' redirected as in the expense export.
            dt = objTimesheet.GetTimesheetDataTableForCSVExport(employeeId, projectId, Convert.ToDateTime(txtStartDate.Text), Convert.ToDateTime(txtDueDate.Text),
                                                                billingType, approvalType, Session("ses_objEmployee").AccountId.ToString)

        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        ' Header and row writing repeat the expense export: names joined by commas, quotes
        ' doubled, fields with a comma or newline wrapped, and CRLF line ends.
        For i = 0 To dt.Columns.Count - 1
            sb.Append(dt.Columns(i).ColumnName + ","c)
        Next
        sb = sb.Remove(sb.Length - 1, 1)
        sb.Append(vbCr & vbLf)

        For i = 0 To dt.Rows.Count - 1
            For j = 0 To dt.Columns.Count - 1
                Dim strTemp As String
                strTemp = dt.Rows(i)(j).ToString()
                If strTemp.Contains(""""c) Then
                    strTemp = strTemp.Replace("""", """""")
                End If
                If strTemp.Contains(","c) Then
                    strTemp = String.Format("""{0}""", strTemp)
                End If
                If strTemp.Contains(Environment.NewLine) Then
                    strTemp = String.Format("""{0}""", strTemp)
                End If
                sb.Append(strTemp + ","c)
            Next
            sb = sb.Remove(sb.Length - 1, 1)
            sb.Append(vbCr & vbLf)
        Next
        Response.Output.Write(sb.ToString())
        Response.Flush()
        Response.[End]()


    End Sub
#End Region

#Region " Import CSV "
    ''' <summary>
    ''' ImportCSVusingQuickbook
    ''' </summary>
    Private Sub ImportCSVusingQuickbook()
        ' The FileName local below hides the page-level field, which the CSV imports set instead.
        Dim FilePath As String
        ' Nothing happens and nothing is reported when no file was uploaded.
        If (FileUpload1.HasFile) Then

            Dim Extension As String = System.IO.Path.GetExtension(FileUpload1.PostedFile.FileName)
            ' The stored name is a GUID without dashes, so the upload's own name is never used on
            ' disk. The original extension is kept only for .xls or .xlsx.
            Dim FileName As String = Guid.NewGuid().ToString("N") & If(Extension = ".xls" OrElse Extension = ".xlsx", Extension, "")
            Dim FolderPath As String = ConfigurationManager.AppSettings("FolderPath")
            FilePath = Server.MapPath(FolderPath & FileName)

            FileUpload1.SaveAs(FilePath)
            Dim ConStr As String = ""

            ' The extension picks the Excel connection string template from configuration, and any
            ' other extension leaves ConStr empty.
            Select Case Extension
                Case ".xls"
                    ConStr = ConfigurationManager.ConnectionStrings("Excel03ConString").ConnectionString
                Case ".xlsx"
                    ConStr = ConfigurationManager.ConnectionStrings("Excel07ConString").ConnectionString
            End Select

            ' The template receives the saved file path as {0} and "Yes" as {1}. The Select Case
            ' below matches header text such as Customer, which the sheet's first row supplies
            ' when the template uses {1} as its header setting.
            ConStr = String.Format(ConStr, FilePath, "Yes")
            Dim connExcel As New OleDb.OleDbConnection(ConStr)
            Dim cmdExcel As New OleDb.OleDbCommand()

            cmdExcel.Connection = connExcel

            connExcel.Open()

            Dim dtExcelSchema As DataTable
            ' Each row of the schema table names one table in the workbook, and its TABLE_NAME is
            ' queried in turn, so every listed sheet is imported.
            dtExcelSchema = connExcel.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Tables, Nothing)


            For k = 0 To dtExcelSchema.Rows.Count - 1
                Dim SheetName As String = dtExcelSchema.Rows(k)("TABLE_NAME").ToString()
                ' The connection is closed and reopened around each sheet's query, and closed
                ' again after that sheet's rows are saved.
                connExcel.Close()

                Dim daExcel As New OleDb.OleDbDataAdapter()
                Dim dtExcel As New DataTable()
                connExcel.Open()
                ' Brackets let sheet names containing spaces or symbols be used as the query
                ' source.
                cmdExcel.CommandText = "SELECT * From [" & SheetName & "]"
                daExcel.SelectCommand = cmdExcel
                daExcel.Fill(dtExcel)

                For t = 0 To dtExcel.Rows.Count - 1
                    ' One client per data row, stamped with the session employee's account and
                    ' creator, the current time converted to that employee's time zone, and the
                    ' same fixed StatusId GUID the CSV client import uses.
                    Dim objClient As New TTS.Client()
                    objClient.AccountId = Session("ses_objEmployee").AccountId
                    objClient.CreatedById = Session("ses_objEmployee").EmployeeId
                    objClient.CreationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                    objClient.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                    objClient.StatusId = Guid.Parse("ac0122d5-3eb2-4d37-adc4-ec6210805968")
                    ' ID is recomputed for every row as IDCheck for the account plus one, so each
                    ' row queries IDCheck again after the previous row's Save.
                    objClient.ID = objClients.IDCheck(Session("ses_objEmployee").AccountId.ToString) + 1
                    Dim strCellValue As String
                    Dim FieldHeader As String

                    ' Columns are matched by exact header text. Unrecognised headers are ignored,
                    ' and a missing one leaves that property unset.
                    For l = 0 To dtExcel.Columns.Count - 1
                        strCellValue = ""
                        FieldHeader = dtExcel.Columns(l).ColumnName
                        Select Case FieldHeader
                            Case "Customer"
                                strCellValue = dtExcel.Rows(t)(l).ToString()
                                objClient.ClientNick = strCellValue
                            ' Company falls back to the nick read so far, which only has a value
                            ' if the Customer column comes before Company. Example: Customer
                            ' "ACME" with an empty Company gives ClientName "ACME". With Company
                            ' to the left of Customer, the fallback reads ClientNick before this
                            ' row sets it.
                            Case "Company"
                                strCellValue = dtExcel.Rows(t)(l).ToString()
                                If strCellValue = "" Then
                                    strCellValue = objClient.ClientNick
                                End If
                                objClient.ClientName = strCellValue
                            Case "Address"
                                strCellValue = dtExcel.Rows(t)(l).ToString()
                                objClient.Address1 = strCellValue
                            Case "Phone"
                                strCellValue = dtExcel.Rows(t)(l).ToString()
                                objClient.Telephone1 = strCellValue
                            Case "Email"
                                strCellValue = dtExcel.Rows(t)(l).ToString()
                                objClient.EmailAddress = strCellValue
                        End Select
                    Next

                    ' A row is saved when either the nick or the name is non-empty, so fully blank
                    ' rows are skipped.
                    If objClient.ClientNick <> "" Or objClient.ClientName <> "" Then
                        objClients.Save(objClient, True, True)
                    End If
                Next
                connExcel.Close()
            Next
            ' The uploaded copy is removed once every sheet has been processed.
            If (IO.File.Exists(FilePath)) Then
                IO.File.Delete(FilePath)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Import_CSV_Department
    ''' </summary>
    Private Sub Import_CSV_Department()
        If (FileUpload2.HasFile) Then
            Dim HasHeaderRow As Boolean = True
            Dim dt As DataTable
            ' Here the page-level FileName field takes the random .csv name and then the full
            ' mapped path, and that path is what the StreamReader opens.
            FileName = Guid.NewGuid().ToString("N") & ".csv"
            Dim Extension As String = System.IO.Path.GetExtension(FileUpload2.PostedFile.FileName)
            Dim FolderPath As String = ConfigurationManager.AppSettings("FolderPath")
            Dim FilePath As String = Server.MapPath(FolderPath & FileName)

            FileUpload2.SaveAs(FilePath)
            FileName = FilePath

            dt = New System.Data.DataTable()
            ' getColumns(True) fixes the DataTable columns, and the Select Case below only acts on
            ' columns named Code, Name or DepartmentStatus.
            For Each colString As String In getColumns(HasHeaderRow)
                dt.Columns.Add(colString)
            Next

            Dim ReadFromFile As New System.IO.StreamReader(FileName)

            ' When HasHeaderRow is True the first line is discarded. Column names always come
            ' from getColumns, never from the file.
            If HasHeaderRow = True Then
                ReadFromFile.ReadLine()
            End If
            Dim line As String = ReadFromFile.ReadLine()

            While (Not (IsNothing(line)))
                ' All double quotes are removed and the line is split on every comma, so values
                ' map to columns by position. Example: "D01","Sales","Disable" becomes
                ' D01,Sales,Disable and fills three columns in order. A line with fewer values
                ' leaves the remaining columns at their defaults, which ToString reads as empty.
                line = line.Replace("""", "")
                dt.Rows.Add(line.Split(","c))
                line = ReadFromFile.ReadLine()
            End While
            ReadFromFile.Close()

            ' One department per DataTable row, with the same account, creator, time-zone-adjusted
            ' timestamps and IDCheck-plus-one ID as the client imports.
            For j = 0 To dt.Rows.Count - 1
                Dim objDepartment As New TTS.Department()
                objDepartment.AccountId = Session("ses_objEmployee").AccountId
                objDepartment.CreatedById = Session("ses_objEmployee").EmployeeId
                objDepartment.CreationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                objDepartment.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                objDepartment.ID = objDepartments.IDCheck(Session("ses_objEmployee").AccountId.ToString) + 1
                Dim strCellValue As String
                Dim FieldHeader As String

                For i = 0 To dt.Columns.Count - 1
                    strCellValue = ""
                    FieldHeader = dt.Columns(i).ColumnName
                    Select Case FieldHeader
                        Case "Code"
                            strCellValue = dt.Rows(j)(i).ToString()
                            objDepartment.Code = strCellValue
                        Case "Name"
                            strCellValue = dt.Rows(j)(i).ToString()
                            objDepartment.Name = strCellValue
                        ' Only the exact text Disable selects the first StatusId GUID. Any other
                        ' value, including an empty cell, gets the GUID the client imports use.
                        ' Without a DepartmentStatus column, StatusId is left unset.
                        Case "DepartmentStatus"
                            strCellValue = dt.Rows(j)(i).ToString()
                            If strCellValue = "Disable" Then
                                objDepartment.StatusId = Guid.Parse("c641060a-18cc-4b9d-8ff5-c4a602d22477")
                            Else
                                objDepartment.StatusId = Guid.Parse("ac0122d5-3eb2-4d37-adc4-ec6210805968")
                            End If
                    End Select
                Next

                ' Rows with an empty Name are skipped, whatever Code holds.
                If objDepartment.Name <> "" Then
                    objDepartments.Save(objDepartment, True, True)
                End If
            Next

            ' Delete the saved copy once all rows have been handled.
            If (IO.File.Exists(FilePath)) Then
                IO.File.Delete(FilePath)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Import_CSV_Client
    ''' </summary>
    Private Sub Import_CSV_Client()
        If (FileUpload2.HasFile) Then
            Dim CountryDT As New DataTable
            Dim objCountry As New TTS.Countrys
            FileName = Guid.NewGuid().ToString("N") & ".csv"
            Dim Extension As String = System.IO.Path.GetExtension(FileUpload2.PostedFile.FileName)
            Dim FolderPath As String = ConfigurationManager.AppSettings("FolderPath")
            Dim FilePath As String = Server.MapPath(FolderPath & FileName)

            FileUpload2.SaveAs(FilePath)
            FileName = FilePath

            ' With hasHeaders True, the reader takes the first record as field headers and parses
            ' quoted fields itself, so commas inside quotes stay within one field.
            Using csv As New LumenWorks.Framework.IO.Csv.CsvReader(New System.IO.StreamReader(FileName), True)
                ' FieldCount and the headers are read once and reused for every record, so fields
                ' are matched by header name rather than by position.
                Dim fieldCount As Integer = csv.FieldCount
                Dim headers As String() = csv.GetFieldHeaders()

                While csv.ReadNextRecord()
                    Dim objClient As New TTS.Client()
                    objClient.AccountId = Session("ses_objEmployee").AccountId
                    objClient.CreatedById = Session("ses_objEmployee").EmployeeId
                    objClient.CreationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                    objClient.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                    ' The ID is again IDCheck for the account plus one, evaluated freshly for each
                    ' record.
                    objClient.ID = objClients.IDCheck(Session("ses_objEmployee").AccountId.ToString) + 1
                    objClient.StatusId = Guid.Parse("ac0122d5-3eb2-4d37-adc4-ec6210805968")
                    Dim FieldHeader As String
                    For i = 0 To fieldCount - 1
                        FieldHeader = headers(i)
                        Select Case FieldHeader
                            Case "ClientName"
                                ' vbNullString is Nothing, and VB string equality treats Nothing
                                ' and "" as equal, so a null or empty field becomes "" and any
                                ' other text is kept as is.
                                objClient.ClientName = IIf(csv(i) = vbNullString, "", csv(i))
                            Case "ClientNick"
                                objClient.ClientNick = IIf(csv(i) = vbNullString, "", csv(i))
                            Case "EmailAddress"
                                objClient.EmailAddress = IIf(csv(i) = vbNullString, "", csv(i))
                            Case "Address1"
                                objClient.Address1 = IIf(csv(i) = vbNullString, "", csv(i))
                            Case "Address2"
                                objClient.Address2 = IIf(csv(i) = vbNullString, "", csv(i))
                            Case "State"
                                objClient.State = IIf(csv(i) = vbNullString, "", csv(i))
                            Case "City"
                                objClient.City = IIf(csv(i) = vbNullString, "", csv(i))
                            Case "Zipcode"
                                objClient.Zipcode = IIf(csv(i) = vbNullString, "", csv(i))
                            Case "Telephone1"
                                objClient.Telephone1 = IIf(csv(i) = vbNullString, "", csv(i))
                            Case "Telephone2"
                                objClient.Telephone2 = IIf(csv(i) = vbNullString, "", csv(i))
                            Case "Fax"
                                objClient.Fax = IIf(csv(i) = vbNullString, "", csv(i))
                            Case "Website"
                                objClient.Website = IIf(csv(i) = vbNullString, "", csv(i))
                            ' The country cell text is looked up through GetCountryDataTable. The
                            ' first matching row supplies CountryId, and no match gives
                            ' Guid.Empty. CountryDT lives outside the loop but is refilled each
                            ' time this column is read.
                            Case "ClientCountry"
                                If Not csv Is Nothing Then
                                    CountryDT = objCountry.GetCountryDataTable("", csv.Item(i), Nothing, Nothing)
                                End If
                                objClient.CountryId = IIf(CountryDT.Rows.Count > 0, CountryDT.Rows(0)("CountryId"), Guid.Empty)

                        End Select
                    Next
                    ' Only ClientName is required here, so a record with just a ClientNick is
                    ' skipped, whereas the spreadsheet import accepts either field.
                    If objClient.ClientName <> "" Then
                        objClients.Save(objClient, True, True)
                    End If
                End While
            End Using

            ' As in the department import, the saved copy is removed after all records are read.
            If (IO.File.Exists(FilePath)) Then
                IO.File.Delete(FilePath)
            End If
        End If
    End Sub
#End Region

End Class
