' Builds the daily timesheet grid's layout, tab order, client-side hour totals and form state.
' AddDescription goes through every grid row and treats the last three rows differently from the
' rest: the two before the last become time-off rows and the last becomes the total row. It also
' collects each row's hours box so that AddTotalCalcuation can emit the JavaScript that sums them.
' UpdateDescription reapplies only the cell labels and spans of that layout. ClearValue and
' SetValue reset or load the timesheet held in ViewState and set which buttons are visible for its
' status.
Imports System.Web.UI.WebControls
Imports System.Web.UI

Imports TTS

Partial Public Class TimesheetDaily
    Inherits System.Web.UI.Page

    Private Sub AddDescription()

        Dim arrColTotalDay1 As New ArrayList
        ' Each control gets the next number, starting at 11. A normal row with a project gets
        ' client 11, project 12, task 13, cost center 14, work type 15, in 16, out 17, hours 18,
        ' percent 19 and description 20. The next row then starts at 21.
        Dim nTabIndex As Integer = 10

        For intI As Integer = 0 To Grd.Rows.Count - 1

            Dim ddClient As DropDownList = CType(Grd.Rows(intI).FindControl("ddClient"), DropDownList)
            nTabIndex += 1
            If ddClient IsNot Nothing Then
                ddClient.TabIndex = nTabIndex
            End If
            Dim ddProject As DropDownList = CType(Grd.Rows(intI).FindControl("ddProject"), DropDownList)
            Dim ddTask As DropDownList = CType(Grd.Rows(intI).FindControl("ddTask"), DropDownList)
            Dim ddCostCenter As DropDownList = CType(Grd.Rows(intI).FindControl("ddCostCenter"), DropDownList)
            Dim ddWorkType As DropDownList = CType(Grd.Rows(intI).FindControl("ddWorkType"), DropDownList)
            ' Row roles depend only on position from the end. With fewer than three rows the roles
            ' shift: with two rows, row 0 is Count-2 and is laid out as a time-off row.
            If intI = Grd.Rows.Count - 3 Or intI = Grd.Rows.Count - 2 Then
                ' Only the time-off dropdown gets a tab index in these rows, so each of them must
                ' contain a ddTimeOff control.
                Dim ddTimeOff As DropDownList = CType(Grd.Rows(intI).FindControl("ddTimeOff"), DropDownList)
                nTabIndex += 1
                ddTimeOff.TabIndex = nTabIndex
            Else

                If ddProject IsNot Nothing Then
                    nTabIndex += 1
                    ddProject.TabIndex = nTabIndex
                End If

                ' Task, cost center and work type are used without a null check, so every normal
                ' row must contain all three.
                nTabIndex += 1
                ddTask.TabIndex = nTabIndex
                nTabIndex += 1
                ddCostCenter.TabIndex = nTabIndex
                nTabIndex += 1
                ddWorkType.TabIndex = nTabIndex

            End If

            Dim txtDay1In As TextBox = CType(Grd.Rows(intI).FindControl("txtDay1In"), TextBox)
            nTabIndex += 1
            txtDay1In.TabIndex = nTabIndex
            Dim txtDay1Out As TextBox = CType(Grd.Rows(intI).FindControl("txtDay1Out"), TextBox)
            nTabIndex += 1
            txtDay1Out.TabIndex = nTabIndex
            Dim txtDay1Hours As TextBox = CType(Grd.Rows(intI).FindControl("txtDay1Hours"), TextBox)
            nTabIndex += 1
            txtDay1Hours.TabIndex = nTabIndex
            Dim txtDay1Per As TextBox = CType(Grd.Rows(intI).FindControl("txtDay1Per"), TextBox)
            nTabIndex += 1
            txtDay1Per.TabIndex = nTabIndex
            Dim txtDescription1 As TextBox = CType(Grd.Rows(intI).FindControl("txtDescription1"), TextBox)

            Dim HP1 As HyperLink = CType(Grd.Rows(intI).FindControl("HP1"), HyperLink)
            ' The link stays visible only when the geo-map setting is on, and the time-off and
            ' total rows hide it again below.
            If objTimesheetSetup.UseGeoMap = False Then
                HP1.Visible = False
            End If

            nTabIndex += 1
            txtDescription1.TabIndex = nTabIndex
            ' The hours box of every row is added, including the total row. The list therefore
            ' follows row order, and its last entry is the total row's box, which
            ' AddTotalCalcuation writes into.
            arrColTotalDay1.Add(txtDay1Hours.ClientID)

            SetJavaScritpCal(txtDay1In, txtDay1Out, txtDay1Hours, 1)
            ' Time-off rows keep only the client dropdown (without postback), the time-off
            ' dropdown, the hours and the description. The in, out and percent validators and
            ' masks are switched off so the hidden boxes cannot block validation.
            If intI = Grd.Rows.Count - 3 Or intI = Grd.Rows.Count - 2 Then
                Dim ddTimeOff As DropDownList = CType(Grd.Rows(intI).FindControl("ddTimeOff"), DropDownList)
                ddTimeOff.Visible = True

                ddClient.AutoPostBack = False
                ddClient.Visible = True
                If ddProject IsNot Nothing Then
                    ddProject.Visible = False
                End If
                ddTask.Visible = False
                ddCostCenter.Visible = False
                ddWorkType.Visible = False
                txtDay1In.Visible = False
                txtDay1Out.Visible = False
                txtDay1Per.Visible = False

                CType(Grd.Rows(intI).FindControl("rev_txtDay1In"), RegularExpressionValidator).Enabled = False
                CType(Grd.Rows(intI).FindControl("MEE_txtDay1In"), AjaxControlToolkit.MaskedEditExtender).Enabled = False
                CType(Grd.Rows(intI).FindControl("rev_txtDay1Out"), RegularExpressionValidator).Enabled = False
                CType(Grd.Rows(intI).FindControl("MEE_txtDay1Out"), AjaxControlToolkit.MaskedEditExtender).Enabled = False
                CType(Grd.Rows(intI).FindControl("rv_txtDay1Per"), RangeValidator).Enabled = False
                HP1.Visible = False

                Grd.Rows(intI).Cells(1).Text = "<B>" & " Time Off " & "</B>"
                ' Cell 2 spans FixColumnSpan() columns to cover cells 3 and 4, which are hidden.
                Grd.Rows(intI).Cells(2).ColumnSpan = FixColumnSpan()
                Grd.Rows(intI).Cells(3).Visible = False
                Grd.Rows(intI).Cells(4).Visible = False

            End If
            ' The total row keeps only its hours box. It becomes the target of the generated total
            ' script.
            If intI = Grd.Rows.Count - 1 Then
                If ddProject IsNot Nothing Then
                    ddProject.Visible = False
                End If
                ddTask.Visible = False
                ddCostCenter.Visible = False
                ddWorkType.Visible = False
                txtDescription1.Visible = False
                txtDay1In.Visible = False
                txtDay1Out.Visible = False
                txtDay1Per.Visible = False

                CType(Grd.Rows(intI).FindControl("rev_txtDay1In"), RegularExpressionValidator).Enabled = False
                CType(Grd.Rows(intI).FindControl("MEE_txtDay1In"), AjaxControlToolkit.MaskedEditExtender).Enabled = False
                CType(Grd.Rows(intI).FindControl("rev_txtDay1Out"), RegularExpressionValidator).Enabled = False
                CType(Grd.Rows(intI).FindControl("MEE_txtDay1Out"), AjaxControlToolkit.MaskedEditExtender).Enabled = False
                CType(Grd.Rows(intI).FindControl("rv_txtDay1Per"), RangeValidator).Enabled = False
                HP1.Visible = False
                ' When the client column is shown, the label sits in cell 0 and spans the full
                ' width. Otherwise it sits in cell 1 and spans one column less. Example: with cost
                ' center and work type both shown, the spans are 5 and 4.
                If objTimesheetSetup.ShowClientinTimesheet = True Then
                    Grd.Rows(intI).Cells(0).Text = "<B>" & " Total " & "</B>"
                    Grd.Rows(intI).Cells(0).ColumnSpan = FixColumnSpanForLastRow()
                    Grd.Rows(intI).Cells(1).Visible = False
                Else
                    Grd.Rows(intI).Cells(1).Text = "<B>" & " Total " & "</B>"
                    Grd.Rows(intI).Cells(1).ColumnSpan = FixColumnSpanForLastRow() - 1
                End If
                Grd.Rows(intI).Cells(2).Visible = False
                Grd.Rows(intI).Cells(3).Visible = False
                Grd.Rows(intI).Cells(4).Visible = False

            End If

        Next
        AddTotalCalcuation(arrColTotalDay1, 1)

    End Sub

    ''' <summary>
    ''' Repeats only the cell text, span and visibility part of AddDescription, without touching
    ''' controls, tab indexes or scripts. The two methods must stay in step when the layout changes.
    ''' </summary>
    Private Sub UpdateDescription()
        For intI As Integer = 0 To Grd.Rows.Count - 1
            If intI = Grd.Rows.Count - 3 Or intI = Grd.Rows.Count - 2 Then
                Grd.Rows(intI).Cells(1).Text = "<B>" & " Time Off " & "</B>"

                Grd.Rows(intI).Cells(2).ColumnSpan = FixColumnSpan()
                Grd.Rows(intI).Cells(3).Visible = False
                Grd.Rows(intI).Cells(4).Visible = False

            End If
            If intI = Grd.Rows.Count - 1 Then
                If objTimesheetSetup.ShowClientinTimesheet = True Then
                    Grd.Rows(intI).Cells(0).Text = "<B>" & " Total " & "</B>"
                    Grd.Rows(intI).Cells(0).ColumnSpan = FixColumnSpanForLastRow()
                    Grd.Rows(intI).Cells(1).Visible = False
                Else
                    Grd.Rows(intI).Cells(1).Text = "<B>" & " Total " & "</B>"
                    Grd.Rows(intI).Cells(1).ColumnSpan = FixColumnSpanForLastRow() - 1
                End If
                Grd.Rows(intI).Cells(2).Visible = False
                Grd.Rows(intI).Cells(3).Visible = False
                Grd.Rows(intI).Cells(4).Visible = False
            End If
        Next

    End Sub

    ''' <summary>
    ''' The in and out boxes both call AdditionCol with the same three client IDs. The hours box
    ''' calls TotalTimeDayN, the function that AddTotalCalcuation emits for the same nDay, so both
    ''' methods must be given the same day number.
    ''' </summary>
    Private Sub SetJavaScritpCal(ByRef txtTimeIn As TextBox, ByRef txtTimeOut As TextBox, ByRef txtTimeHour As TextBox, ByVal nDay As Integer)
        txtTimeIn.Attributes.Add("onchange", "AdditionCol('" & txtTimeIn.ClientID & "', '" & txtTimeOut.ClientID & "', '" & txtTimeHour.ClientID & "');")
        txtTimeOut.Attributes.Add("onchange", "AdditionCol('" & txtTimeIn.ClientID & "', '" & txtTimeOut.ClientID & "', '" & txtTimeHour.ClientID & "');")
        txtTimeHour.Attributes.Add("onchange", "TotalTimeDay" & nDay & "();")
    End Sub

    ''' <summary>
    ''' Emits a JavaScript function that adds up every listed hours box except the last one and
    ''' writes the sum into the last one. It then always calls GrandTotal, even when nothing was
    ''' written. An empty list fails on the Count - 1 lookup.
    ''' </summary>
    Private Sub AddTotalCalcuation(ByVal colTotalDay As ArrayList, ByVal nDay As Integer)
        Dim strScriptTotal As String = ""

        strScriptTotal = "<script type = 'text/javascript'>"

        strScriptTotal = strScriptTotal & " function TotalTimeDay" & nDay & "() {"
        strScriptTotal = strScriptTotal & " var ntotalHour = 0;"
        strScriptTotal = strScriptTotal & " var ntotalMin = 0;"
        ' The last ID is the output box. With a single entry the loop adds nothing, and the box is
        ' set to "00:00".
        strScriptTotal = strScriptTotal & " var objtxtTotal = document.getElementById('" & colTotalDay(colTotalDay.Count - 1).ToString & "');"
        For intI As Integer = 0 To colTotalDay.Count - 2
            strScriptTotal = strScriptTotal & " var objTime" & intI & " = document.getElementById('" & colTotalDay(intI) & "');"

            strScriptTotal = strScriptTotal & " var strTime" & intI & " = objTime" & intI & ".value;"

            ' Each value is read as "HH:MM", with characters 0–1 as hours and 3–4 as minutes. A
            ' part that does not parse counts as zero.
            strScriptTotal = strScriptTotal & " var strTime" & intI & "Hours = strTime" & intI & ".substring(0, 2);"
            strScriptTotal = strScriptTotal & " var strTime" & intI & "Mins = strTime" & intI & ".substring(3, 5);"

            strScriptTotal = strScriptTotal & " var nTime" & intI & "Hours = parseInt(strTime" & intI & "Hours) * 60 * 60;"
            strScriptTotal = strScriptTotal & " if (isNaN(nTime" & intI & "Hours)) { " & " nTime" & intI & "Hours = 0; }"
            strScriptTotal = strScriptTotal & " var nTime" & intI & "Mins = parseInt(strTime" & intI & "Mins) * 60;"
            strScriptTotal = strScriptTotal & " if (isNaN(nTime" & intI & "Mins)) { " & " nTime" & intI & "Mins = 0; }"

            strScriptTotal = strScriptTotal & " ntotalHour = ntotalHour + nTime" & intI & "Hours;"
            strScriptTotal = strScriptTotal & " ntotalMin = ntotalMin + nTime" & intI & "Mins;"

        Next
        ' The running total is in seconds. Example: "08:30" gives 30600 and "01:45" gives 6300.
        ' The sum is 36900, giving hh = 10 and 900 seconds left, so mm = 15 and the result is
        ' "10:15".
        strScriptTotal = strScriptTotal & " var msec = ntotalHour + ntotalMin;"
        strScriptTotal = strScriptTotal & " var hh = Math.floor(msec / 60 / 60);"
        strScriptTotal = strScriptTotal & " msec -= hh * 60 * 60;"
        strScriptTotal = strScriptTotal & " var mm = Math.floor(msec  / 60);"
        strScriptTotal = strScriptTotal & " msec -= mm  * 60;"

        strScriptTotal = strScriptTotal & " if (isNaN(hh) == false && isNaN(mm) == false) {"
        strScriptTotal = strScriptTotal & " var strhh = hh;"
        strScriptTotal = strScriptTotal & " var strmm = mm;"

        ' Only values under 10 get a leading zero, so 100 or more hours keep all their digits.
        strScriptTotal = strScriptTotal & " if (hh < 10) strhh = '0' + hh;"
        strScriptTotal = strScriptTotal & " if (mm < 10) strmm = '0' + mm;"

        strScriptTotal = strScriptTotal & " objtxtTotal.value = strhh + ':' + strmm;"
        strScriptTotal = strScriptTotal & " }"
        strScriptTotal = strScriptTotal & "GrandTotal();} </script>"
        ' The key includes the day number, so each day's function is registered under its own key.
        ' The script string already carries its own script tags, which is why addScriptTags is
        ' False.
        ScriptManager.RegisterClientScriptBlock(Page, GetType(String), "TotalTimeDay" & nDay, strScriptTotal, False)
    End Sub

    ''' <summary>
    ''' Starts at 3 and drops one for each hidden optional column, so the result ranges from 1 to 3.
    ''' Example: with cost center hidden and work type shown, it returns 2.
    ''' </summary>
    Private Function FixColumnSpan() As Integer
        Dim nColumnSpan As Integer = 3
        If objTimesheetSetup.ShowCostCenterinTimeSheet = False Then
            nColumnSpan -= 1
        End If
        If objTimesheetSetup.ShowWorkTypeinTimeSheet = False Then
            nColumnSpan -= 1
        End If

        Return nColumnSpan
    End Function

    ''' <summary>
    ''' Works the same way as FixColumnSpan but starts at 5, so the result ranges from 3 to 5.
    ''' </summary>
    Private Function FixColumnSpanForLastRow() As Integer
        Dim nColumnSpan As Integer = 5
        If objTimesheetSetup.ShowCostCenterinTimeSheet = False Then
            nColumnSpan -= 1
        End If
        If objTimesheetSetup.ShowWorkTypeinTimeSheet = False Then
            nColumnSpan -= 1
        End If

        Return nColumnSpan
    End Function

    ''' <summary>
    ''' Loops only up to Count-4, which leaves out the two time-off rows and the total row. Status
    ''' is compared in lower case, so "Approved" and "SUBMITTED" both lock the row. Unlike
    ''' AddDescription, it uses ddProject directly, so each of these rows must contain it.
    ''' </summary>
    Private Sub FreezeRow()
        For intI As Integer = 0 To Grd.Rows.Count - 4
            Dim strStatus As String = CType(Grd.Rows(intI).FindControl("lblStatusDescription"), Label).Text
            If strStatus.ToLower = "approved" Or strStatus.ToLower = "submitted" Then

                CType(Grd.Rows(intI).FindControl("ddClient"), DropDownList).Enabled = False

                CType(Grd.Rows(intI).FindControl("ddProject"), DropDownList).Enabled = False
                CType(Grd.Rows(intI).FindControl("ddTask"), DropDownList).Enabled = False
                CType(Grd.Rows(intI).FindControl("ddCostCenter"), DropDownList).Enabled = False
                CType(Grd.Rows(intI).FindControl("ddWorkType"), DropDownList).Enabled = False

                CType(Grd.Rows(intI).FindControl("txtDay1Per"), TextBox).Enabled = False
                CType(Grd.Rows(intI).FindControl("txtDay1In"), TextBox).Enabled = False
                CType(Grd.Rows(intI).FindControl("txtDay1Out"), TextBox).Enabled = False
                CType(Grd.Rows(intI).FindControl("txtDay1Hours"), TextBox).Enabled = False

                CType(Grd.Rows(intI).FindControl("txtDescription1"), TextBox).Enabled = False

            End If
        Next

    End Sub

    ''' <summary>
    ''' Resets the form before a timesheet is loaded. If labDate (moved one day for "Next" or
    ''' "Previous") falls outside the loaded timesheet's start and end dates, the ViewState keys and
    ''' objects are cleared, so the held timesheet is dropped.
    ''' </summary>
    Private Sub ClearValue(Optional ByVal bUpdateEmployee As Boolean = True, Optional ByVal TimesheetIdFix As String = "")

        If bUpdateEmployee = True Then
            ' If this role check fails, the employee dropdown is forced to the signed-in employee.
            If Not Session("ses_objEmployee").IsEmployeeHaveRole("afd634e4-7d2e-4ed2-b74b-e15bb2f4e845", "40660cae-ea8f-420c-966f-eb0d1eb4a023") Then
                ddEmployee.SelectedValue = Session("ses_objEmployee").EmployeeId.ToString
            End If
        End If

        If Session("ses_objEmployee").IsEmployeeHaveRole("5159c39b-159f-458e-9ea2-e8eb529a728f") Then
            ' Compares labDate with today's date in the employee's time zone as short-date
            ' strings. Both sides must therefore use the same culture format. If the dates differ,
            ' the add button is hidden.
            If labDate.Text <> System.TimeZoneInfo.ConvertTime(Now, System.TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue)).ToShortDateString Then
                btnAdd.Visible = False
            End If
        End If

        ' These fixed indexes depend on the item order declared in the page markup.
        ddAbsenceType.SelectedIndex = 3

        radStatus.SelectedIndex = 1

        btnAddRow.Enabled = True
        Grd.SelectedIndex = -1
        If Not Me.ViewState("TimesheetId") Is Nothing Then
            objTimesheet = objTimesheets.GetById(Me.ViewState("TimesheetId").ToString)

            If TimesheetIdFix = "Next" Then
                ' Example: with labDate on the 7th and a timesheet running from the 1st to the
                ' 7th, "Next" checks the 8th. That is after EndDate, so the timesheet is cleared.
                If CDate(labDate.Text).AddDays(1) < objTimesheet.StartDate Or CDate(labDate.Text).AddDays(1) > objTimesheet.EndDate Then
                    Me.ViewState("IDExpr") = Nothing
                    Me.ViewState("TimesheetId") = Nothing
                    objTimesheet = Nothing
                    objTimesheetDetail = Nothing
                End If
            ElseIf TimesheetIdFix = "Previous" Then
                If CDate(labDate.Text).AddDays(-1) < objTimesheet.StartDate Or CDate(labDate.Text).AddDays(-1) > objTimesheet.EndDate Then
                    Me.ViewState("IDExpr") = Nothing
                    Me.ViewState("TimesheetId") = Nothing
                    objTimesheet = Nothing
                    objTimesheetDetail = Nothing
                End If
            Else
                If CDate(labDate.Text) < objTimesheet.StartDate Or CDate(labDate.Text) > objTimesheet.EndDate Then
                    Me.ViewState("IDExpr") = Nothing
                    Me.ViewState("TimesheetId") = Nothing
                    objTimesheet = Nothing
                    objTimesheetDetail = Nothing
                End If
            End If

            ' The entry date is cleared only when a timesheet ID was held, whether or not the
            ' timesheet was kept.
            txtTimeEntryDate.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Loads the timesheet by ID. If loading fails, the exception is stored in the session and the
    ''' user is sent to the error page. The redirect ends the response, so the lines below do not
    ''' run with a missing timesheet.
    ''' </summary>
    Private Sub SetValue(ByVal strID As String)
        Try
            objTimesheet = objTimesheets.GetById(strID)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        SetEmployeeDropdown()
        ' A date of 1/1/1900 means no entry date and is shown as an empty box.
        txtTimeEntryDate.Text = IIf(objTimesheet.TimeEntryDate = #1/1/1900#, "", objTimesheet.TimeEntryDate.ToShortDateString())

        SetValuesTimesheetStatus(objTimesheet.StatusId.ToString)

        SetValueDetail()

        ' Only the employee name passes through EscapeJsText. The dates come from
        ' ToShortDateString.
        btnDelete.Attributes("onclick") = "javascript:return confirm('Are you sure to delete Timesheet  " & objTimesheet.StartDate.ToShortDateString & " - " & objTimesheet.EndDate.ToShortDateString & " of " & EscapeJsText(objTimesheet.Employee.FullName) & " ?')"
        ' The status ID selects one of three button layouts. A status matching none of them leaves
        ' the button visibility as it was.
        If objTimesheet.StatusId.ToString = "12ad7f06-0ccb-4bc8-a315-5bc17d49ffe5" Then
            'Submitted timesheet
            btnUnSubmit.Visible = True
            btnUnSubmitDown.Visible = True
            btnDelete.Visible = False
            btnStartTimer.Visible = False
            btnSubmit.Visible = False
            btnSubmitDown.Visible = False
            btnSave.Visible = False
            btnSaveDown.Visible = False
            Grd.Enabled = True
            txtTimeEntryDate.Enabled = False
            btnAddRow.Enabled = False
        ElseIf objTimesheet.StatusId.ToString = "35dcbd01-8b93-4cfa-9039-8d38370c869a" Or objTimesheet.StatusId.ToString = "8acad98c-b189-40fc-9448-625495d14b75" Then
            'draft
            btnUnSubmit.Visible = False
            btnUnSubmitDown.Visible = False
            btnDelete.Visible = True
            btnSubmit.Visible = True
            btnSubmitDown.Visible = True
            ' The timer button appears only when today, in the employee's time zone, falls between
            ' the ViewState startday and EndDay values, both ends included. Otherwise its
            ' visibility is left unchanged.
            If CDate(ViewState("startday")) <= CDate(System.TimeZoneInfo.ConvertTime(Now, System.TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue)).ToShortDateString) And CDate(System.TimeZoneInfo.ConvertTime(Now, System.TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue)).ToShortDateString) <= CDate(ViewState("EndDay")) Then
                btnStartTimer.Visible = True
            End If

            btnSave.Visible = True
            btnSaveDown.Visible = True
            Grd.Enabled = True
            txtTimeEntryDate.Enabled = True
            btnAddRow.Enabled = True
        ElseIf objTimesheet.StatusId.ToString = "0ba5f387-f6cd-4075-8aa9-6b0c9cc75d36" Then
            ' This status hides every action button and blocks new rows and date edits, while the
            ' grid stays enabled.
            btnUnSubmit.Visible = False
            btnUnSubmitDown.Visible = False
            btnDelete.Visible = False
            btnStartTimer.Visible = False
            btnSubmit.Visible = False
            btnSubmitDown.Visible = False
            btnSave.Visible = False
            btnSaveDown.Visible = False
            Grd.Enabled = True
            txtTimeEntryDate.Enabled = False
            btnAddRow.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Prepares text for a single-quoted JavaScript string inside an HTML attribute. Backslashes
    ''' are escaped first so the backslashes added by the later replacements are not doubled. For
    ''' example, a'b becomes a\'b, and Nothing becomes an empty string.
    ''' </summary>
    Private Function EscapeJsText(ByVal strText As String) As String
        If strText Is Nothing Then Return ""
        Return strText.Replace("\", "\\").Replace("'", "\'").Replace("""", "\""").Replace("<", "\x3c").Replace(">", "\x3e").Replace(vbCr, "\r").Replace(vbLf, "\n")
    End Function

End Class
