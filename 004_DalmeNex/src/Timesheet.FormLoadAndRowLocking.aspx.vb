' Builds and locks the timesheet entry form on the server. AddTotalCalcuation emits a per-day
' client script that adds up HH:MM boxes into a day total, while FixColumnSpan and
' FixColumnSpanForLastRow size grid cells to the cost center and work type columns that the setup
' shows. SetValue loads one timesheet by id into the shared objTimesheet, fills the header fields
' and then picks the visible action buttons from its status id; ClearValue undoes that state by
' emptying the fields, the ViewState keys and both timesheet objects. FreezeRow disables every
' input of grid rows whose status label reads approved or submitted.
Imports TTS
Imports System.Net.Mail
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web
Partial Public Class Timesheet
    Inherits System.Web.UI.Page

#Region "Page Method"
    ''' <summary>
    ''' The last entry of colTotalDay must be the client id of the day's total box and all earlier
    ''' entries the ids of its time boxes, so the list needs at least one entry. With one entry, no
    ''' boxes are read and the total becomes 00:00.
    ''' </summary>
    Private Sub AddTotalCalcuation(ByVal colTotalDay As System.Collections.ArrayList, ByVal nDay As Integer)
        Dim strScripTotaltime As String = ""
        strScripTotaltime = "<script type = 'text/javascript'>"
        ' The function name carries nDay so each day gets its own TotalTimeDay function. The same
        ' value is the registration key below, so a second registration for the same day is
        ' ignored.
        strScripTotaltime = strScripTotaltime & " function TotalTimeDay" & nDay & "() {"
        strScripTotaltime = strScripTotaltime & " var ntotalHour = 0;"
        strScripTotaltime = strScripTotaltime & " var ntotalMin = 0;"
        strScripTotaltime = strScripTotaltime & " var objtxtTotal = document.getElementById('" & colTotalDay(colTotalDay.Count - 1).ToString & "');"
        For i As Integer = 0 To colTotalDay.Count - 2
            strScripTotaltime = strScripTotaltime & " var objTime" & i & " = document.getElementById('" & colTotalDay(i) & "');"
            strScripTotaltime = strScripTotaltime & " var strTime" & i & " = objTime" & i & ".value;"
            ' Each box is read as HH:MM by position: characters 0-1 are hours and 3-4 are minutes,
            ' and both are turned into seconds.
            strScripTotaltime = strScripTotaltime & " var strTime" & i & "Hours = strTime" & i & ".substring(0, 2);"
            strScripTotaltime = strScripTotaltime & " var strTime" & i & "Mins = strTime" & i & ".substring(3, 5);"
            strScripTotaltime = strScripTotaltime & " var nTime" & i & "Hours = parseInt(strTime" & i & "Hours) * 60 * 60;"
            ' A blank or non-numeric part makes parseInt return NaN, which is counted as zero so
            ' one bad box does not spoil the whole day total.
            strScripTotaltime = strScripTotaltime & " if (isNaN(nTime" & i & "Hours)) { nTime" & i & "Hours = 00; }"
            strScripTotaltime = strScripTotaltime & " var nTime" & i & "Mins = parseInt(strTime" & i & "Mins) * 60;"
            strScripTotaltime = strScripTotaltime & " if (isNaN(nTime" & i & "Mins)) { nTime" & i & "Mins = 00; }"
            strScripTotaltime = strScripTotaltime & " ntotalHour = ntotalHour + nTime" & i & "Hours;"
            strScripTotaltime = strScripTotaltime & " ntotalMin = ntotalMin + nTime" & i & "Mins;"
        Next
        ' msec holds the summed seconds. Example: "01:30" and "02:45" give 10800 + 4500 = 15300,
        ' so hh = 4, 900 seconds remain, mm = 15, and the total shows "04:15".
        strScripTotaltime = strScripTotaltime & " var msec = ntotalHour + ntotalMin;"
        strScripTotaltime = strScripTotaltime & " var hh = Math.floor(msec / 60 / 60);"
        strScripTotaltime = strScripTotaltime & " msec -= hh * 60 * 60;"
        strScripTotaltime = strScripTotaltime & " var mm = Math.floor(msec  / 60);"
        strScripTotaltime = strScripTotaltime & " msec -= mm  * 60;"
        strScripTotaltime = strScripTotaltime & " if (isNaN(hh) == false && isNaN(mm) == false) {"
        strScripTotaltime = strScripTotaltime & " var strhh = hh;"
        strScripTotaltime = strScripTotaltime & " var strmm = mm;"
        ' Hours and minutes under 10 get a leading zero so the total keeps the same HH:MM shape
        ' the boxes are read in.
        strScripTotaltime = strScripTotaltime & " if (hh < 10) strhh = '0' + hh;"
        strScripTotaltime = strScripTotaltime & " if (mm < 10) strmm =  '0' + mm;"
        strScripTotaltime = strScripTotaltime & " objtxtTotal.value = strhh + ':' + strmm;"
        strScripTotaltime = strScripTotaltime & " }"
        ' After the day total is written, CalculateTotaltime is called so any further total on the
        ' page follows the change.
        strScripTotaltime = strScripTotaltime & "CalculateTotaltime();} </script>"
        ' The last argument is False because the string already carries its own script tags.
        ScriptManager.RegisterClientScriptBlock(Page, GetType(String), "TotalTimeDay" & nDay, strScripTotaltime, False)
    End Sub
    ''' <summary>
    ''' Starts at 3 and drops one for each optional column the setup hides, so the result is 3, 2 or
    ''' 1.
    ''' </summary>
    Private Function FixColumnSpan() As Integer
        'Fix Column Span
        Dim nColumnSpan As Integer = 3
        If Not objTimesheetSetup.ShowCostCenterinTimeSheet Then
            nColumnSpan = nColumnSpan - 1
        End If
        If Not objTimesheetSetup.ShowWorkTypeinTimeSheet Then
            nColumnSpan = nColumnSpan - 1
        End If
        Return nColumnSpan
    End Function
    ''' <summary>
    ''' Same rule as FixColumnSpan but from a base of 5, so the last row spans 5, 4 or 3 cells.
    ''' </summary>
    Private Function FixColumnSpanForLastRow() As Integer
        'Fix Column Span
        Dim nColumnSpan As Integer = 5
        If Not objTimesheetSetup.ShowCostCenterinTimeSheet Then
            nColumnSpan = nColumnSpan - 1
        End If
        If Not objTimesheetSetup.ShowWorkTypeinTimeSheet Then
            nColumnSpan = nColumnSpan - 1
        End If
        Return nColumnSpan
    End Function
    Private Sub FreezeRow()
        ' The loop stops at Count - 4, so the last three grid rows are never frozen, and a grid of
        ' three rows or fewer is left untouched.
        For RowIndex As Integer = 0 To Grd.Rows.Count - 4
            Dim strstatus As String = CType(Grd.Rows(RowIndex).FindControl("lblStatusDescription"), Label).Text
            ' The status text is lower-cased before the compare, so any casing of approved or
            ' submitted locks the row.
            If strstatus.ToLower = "approved" Or strstatus.ToLower = "submitted" Then
                ' Every control named here must exist in each row reached, since the result of
                ' FindControl is cast and used without a check.
                CType(Grd.Rows(RowIndex).FindControl("ddClient"), DropDownList).Enabled = False
                CType(Grd.Rows(RowIndex).FindControl("ddProject"), DropDownList).Enabled = False
                CType(Grd.Rows(RowIndex).FindControl("ddTask"), DropDownList).Enabled = False
                CType(Grd.Rows(RowIndex).FindControl("ddCostCenter"), DropDownList).Enabled = False
                CType(Grd.Rows(RowIndex).FindControl("ddWorkType"), DropDownList).Enabled = False


                CType(Grd.Rows(RowIndex).FindControl("txtDay1Per"), TextBox).Enabled = False
                CType(Grd.Rows(RowIndex).FindControl("txtDay2Per"), TextBox).Enabled = False
                CType(Grd.Rows(RowIndex).FindControl("txtDay3Per"), TextBox).Enabled = False
                CType(Grd.Rows(RowIndex).FindControl("txtDay4Per"), TextBox).Enabled = False
                CType(Grd.Rows(RowIndex).FindControl("txtDay5Per"), TextBox).Enabled = False
                CType(Grd.Rows(RowIndex).FindControl("txtDay6Per"), TextBox).Enabled = False
                CType(Grd.Rows(RowIndex).FindControl("txtDay7Per"), TextBox).Enabled = False
                ' Days 8 to 14 exist only for one period type id, so their boxes are disabled only
                ' when the working day type has that id; the same test guards each group of boxes
                ' below.
                If objWorkingDayType.TimesheetPeriodTypeId.ToString() = "2c175bd5-b6f2-4a28-b1f4-07fbf1c9c3bd" Then
                    CType(Grd.Rows(RowIndex).FindControl("txtDay8Per"), TextBox).Enabled = False
                    CType(Grd.Rows(RowIndex).FindControl("txtDay9Per"), TextBox).Enabled = False
                    CType(Grd.Rows(RowIndex).FindControl("txtDay10Per"), TextBox).Enabled = False
                    CType(Grd.Rows(RowIndex).FindControl("txtDay11Per"), TextBox).Enabled = False
                    CType(Grd.Rows(RowIndex).FindControl("txtDay12Per"), TextBox).Enabled = False
                    CType(Grd.Rows(RowIndex).FindControl("txtDay13Per"), TextBox).Enabled = False
                    CType(Grd.Rows(RowIndex).FindControl("txtDay14Per"), TextBox).Enabled = False

                End If

                ' In, Out, Hours and Description boxes get the same treatment as the Per boxes:
                ' days 1 to 7 always, days 8 to 14 only for the longer period type.
                CType(Grd.Rows(RowIndex).FindControl("txtDay1In"), TextBox).Enabled = False
                CType(Grd.Rows(RowIndex).FindControl("txtDay2In"), TextBox).Enabled = False
                CType(Grd.Rows(RowIndex).FindControl("txtDay3In"), TextBox).Enabled = False
                CType(Grd.Rows(RowIndex).FindControl("txtDay4In"), TextBox).Enabled = False
                CType(Grd.Rows(RowIndex).FindControl("txtDay5In"), TextBox).Enabled = False
                CType(Grd.Rows(RowIndex).FindControl("txtDay6In"), TextBox).Enabled = False
                CType(Grd.Rows(RowIndex).FindControl("txtDay7In"), TextBox).Enabled = False
                If objWorkingDayType.TimesheetPeriodTypeId.ToString() = "2c175bd5-b6f2-4a28-b1f4-07fbf1c9c3bd" Then
                    CType(Grd.Rows(RowIndex).FindControl("txtDay8In"), TextBox).Enabled = False
                    CType(Grd.Rows(RowIndex).FindControl("txtDay9In"), TextBox).Enabled = False
                    CType(Grd.Rows(RowIndex).FindControl("txtDay10In"), TextBox).Enabled = False
                    CType(Grd.Rows(RowIndex).FindControl("txtDay11In"), TextBox).Enabled = False
                    CType(Grd.Rows(RowIndex).FindControl("txtDay12In"), TextBox).Enabled = False
                    CType(Grd.Rows(RowIndex).FindControl("txtDay13In"), TextBox).Enabled = False
                    CType(Grd.Rows(RowIndex).FindControl("txtDay14In"), TextBox).Enabled = False
                End If
                CType(Grd.Rows(RowIndex).FindControl("txtDay1Out"), TextBox).Enabled = False
                CType(Grd.Rows(RowIndex).FindControl("txtDay2Out"), TextBox).Enabled = False
                CType(Grd.Rows(RowIndex).FindControl("txtDay3Out"), TextBox).Enabled = False
                CType(Grd.Rows(RowIndex).FindControl("txtDay4Out"), TextBox).Enabled = False
                CType(Grd.Rows(RowIndex).FindControl("txtDay5Out"), TextBox).Enabled = False
                CType(Grd.Rows(RowIndex).FindControl("txtDay6Out"), TextBox).Enabled = False
                CType(Grd.Rows(RowIndex).FindControl("txtDay7Out"), TextBox).Enabled = False
                If objWorkingDayType.TimesheetPeriodTypeId.ToString() = "2c175bd5-b6f2-4a28-b1f4-07fbf1c9c3bd" Then
                    CType(Grd.Rows(RowIndex).FindControl("txtDay8Out"), TextBox).Enabled = False
                    CType(Grd.Rows(RowIndex).FindControl("txtDay9Out"), TextBox).Enabled = False
                    CType(Grd.Rows(RowIndex).FindControl("txtDay10Out"), TextBox).Enabled = False
                    CType(Grd.Rows(RowIndex).FindControl("txtDay11Out"), TextBox).Enabled = False
                    CType(Grd.Rows(RowIndex).FindControl("txtDay12Out"), TextBox).Enabled = False
                    CType(Grd.Rows(RowIndex).FindControl("txtDay13Out"), TextBox).Enabled = False
                    CType(Grd.Rows(RowIndex).FindControl("txtDay14Out"), TextBox).Enabled = False
                End If
                CType(Grd.Rows(RowIndex).FindControl("txtDay1Hours"), TextBox).Enabled = False
                CType(Grd.Rows(RowIndex).FindControl("txtDay2Hours"), TextBox).Enabled = False
                CType(Grd.Rows(RowIndex).FindControl("txtDay3Hours"), TextBox).Enabled = False
                CType(Grd.Rows(RowIndex).FindControl("txtDay4Hours"), TextBox).Enabled = False
                CType(Grd.Rows(RowIndex).FindControl("txtDay5Hours"), TextBox).Enabled = False
                CType(Grd.Rows(RowIndex).FindControl("txtDay6Hours"), TextBox).Enabled = False
                CType(Grd.Rows(RowIndex).FindControl("txtDay7Hours"), TextBox).Enabled = False
                If objWorkingDayType.TimesheetPeriodTypeId.ToString() = "2c175bd5-b6f2-4a28-b1f4-07fbf1c9c3bd" Then
                    CType(Grd.Rows(RowIndex).FindControl("txtDay8Hours"), TextBox).Enabled = False
                    CType(Grd.Rows(RowIndex).FindControl("txtDay9Hours"), TextBox).Enabled = False
                    CType(Grd.Rows(RowIndex).FindControl("txtDay10Hours"), TextBox).Enabled = False
                    CType(Grd.Rows(RowIndex).FindControl("txtDay11Hours"), TextBox).Enabled = False
                    CType(Grd.Rows(RowIndex).FindControl("txtDay12Hours"), TextBox).Enabled = False
                    CType(Grd.Rows(RowIndex).FindControl("txtDay13Hours"), TextBox).Enabled = False
                    CType(Grd.Rows(RowIndex).FindControl("txtDay14Hours"), TextBox).Enabled = False
                End If
                CType(Grd.Rows(RowIndex).FindControl("txtDescription1"), TextBox).Enabled = False
                CType(Grd.Rows(RowIndex).FindControl("txtDescription2"), TextBox).Enabled = False
                CType(Grd.Rows(RowIndex).FindControl("txtDescription3"), TextBox).Enabled = False
                CType(Grd.Rows(RowIndex).FindControl("txtDescription4"), TextBox).Enabled = False
                CType(Grd.Rows(RowIndex).FindControl("txtDescription5"), TextBox).Enabled = False
                CType(Grd.Rows(RowIndex).FindControl("txtDescription6"), TextBox).Enabled = False
                CType(Grd.Rows(RowIndex).FindControl("txtDescription7"), TextBox).Enabled = False
                If objWorkingDayType.TimesheetPeriodTypeId.ToString() = "2c175bd5-b6f2-4a28-b1f4-07fbf1c9c3bd" Then
                    CType(Grd.Rows(RowIndex).FindControl("txtDescription8"), TextBox).Enabled = False
                    CType(Grd.Rows(RowIndex).FindControl("txtDescription9"), TextBox).Enabled = False
                    CType(Grd.Rows(RowIndex).FindControl("txtDescription10"), TextBox).Enabled = False
                    CType(Grd.Rows(RowIndex).FindControl("txtDescription11"), TextBox).Enabled = False
                    CType(Grd.Rows(RowIndex).FindControl("txtDescription12"), TextBox).Enabled = False
                    CType(Grd.Rows(RowIndex).FindControl("txtDescription13"), TextBox).Enabled = False
                    CType(Grd.Rows(RowIndex).FindControl("txtDescription14"), TextBox).Enabled = False

                End If
            End If
        Next

    End Sub

#End Region
#Region "Sub Method"
    ''' <summary>
    ''' Pass False to keep the chosen employee, for example when the form is reset but the same
    ''' employee stays selected.
    ''' </summary>
    Private Sub ClearValue(Optional ByVal bUpdateEmployee As Boolean = True)
        'Load emplyee
        If bUpdateEmployee Then
            ' Users who lack both listed role ids are put back on their own employee record. Users
            ' who have either role keep whatever employee is selected.
            If Not Session("ses_objEmployee").IsEmployeeHaveRole("afd634e4-7d2e-4ed2-b74b-e15bb2f4e845", "40660cae-ea8f-420c-966f-eb0d1eb4a023") Then
                ddEmployee.SelectedValue = Session("ses_objEmployee").EmployeeId.ToString
            End If
        End If
        txtTimeEntryDate.Text = ""
        txtTotalHours.Text = ""
        txtDescription.Text = ""
        btnAddRow.Enabled = True
        ddTimesheetStatus.SelectedIndex = -1
        Grd.SelectedIndex = -1
        ' Clearing IDExpr, TimesheetId and both timesheet objects means later code sees no
        ' timesheet loaded, as after a fresh open of the page.
        ViewState("IDExpr") = Nothing
        ViewState("TimesheetId") = Nothing
        objTimesheet = Nothing
        objTimesheetDetail = Nothing
    End Sub
    Private Sub SetValue(ByVal strID As String)
        Try
            ' A failed load stores the exception in the session for the error page.
            ' Response.Redirect with one argument ends the response, so the lines after the Try
            ' block do not run with an unset objTimesheet.
            objTimesheet = objTimesheets.GetById(strID)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        'Select employee
        SetEmployeeDropdown()
        ' A TimeEntryDate equal to the literal date is shown as an empty box instead of a date.
        txtTimeEntryDate.Text = IIf(objTimesheet.TimeEntryDate = #12/30/1899#, "", objTimesheet.TimeEntryDate.ToShortDateString)
        ' A zero duration shows as blank. Otherwise the decimal point of the number's text is
        ' swapped for a colon to look like a time.
        txtTotalHours.Text = IIf(objTimesheet.TotalDuration = 0, "", objTimesheet.TotalDuration.ToString.Replace(".", ":"))
        txtDescription.Text = objTimesheet.Description
        SetValuesTimesheetStatus(objTimesheet.StatusId.ToString)
        'Setvalue Detail
        SetValueDetail()
        'Button delete
        btnDelete.Attributes("onclick") = "javascript:return confirm('Are you sure to delete Timesheet  " & HttpUtility.JavaScriptStringEncode(objTimesheet.StartDate.ToShortDateString) & " - " & HttpUtility.JavaScriptStringEncode(objTimesheet.EndDate.ToShortDateString) & " of " & HttpUtility.JavaScriptStringEncode(objTimesheet.Employee.FullName) & " ?')"
        ' Only the unsubmit buttons show for this status id. Save, submit, copy, delete and the
        ' timer are hidden, and the header fields and Add Row are locked.
        If objTimesheet.StatusId.ToString = "12ad7f06-0ccb-4bc8-a315-5bc17d49ffe5" Then
            btnUnSubmit.Visible = True
            btnUnSubmitDown.Visible = True
            btnDelete.Visible = False
            btnStartTimer.Visible = False
            btnSubmit.Visible = False
            btnSubmitDown.Visible = False
            btnCopy.Visible = False
            txtCopyDate.Visible = False
            cv__CopyDate.Enabled = False
            ce_CopyDate.Enabled = False
            btnSave.Visible = False
            btnSaveDown.Visible = False
            ' The grid stays enabled in every branch, so per-row locking is left to FreezeRow
            ' rather than disabling the whole grid.
            Grd.Enabled = True
            txtDescription.Enabled = False
            txtTimeEntryDate.Enabled = False
            btnAddRow.Enabled = False
        ElseIf objTimesheet.StatusId.ToString = "35dcbd01-8b93-4cfa-9039-8d38370c869a" Or objTimesheet.StatusId.ToString = "8acad98c-b189-40fc-9448-625495d14b75" Then
            btnUnSubmit.Visible = False
            btnUnSubmitDown.Visible = False
            btnDelete.Visible = True
            ' The current time is converted to the employee's own time zone and cut to a date, so
            ' only the calendar day is compared with startday and EndDay. The timer button shows
            ' only when that day falls inside the period, both ends included. If it falls outside,
            ' the button keeps whatever visibility it already had.
            If CDate(ViewState("startday")) <= CDate(TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue)).ToShortDateString) And CDate(TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue)).ToShortDateString) <= CDate(ViewState("EndDay")) Then
                btnStartTimer.Visible = True
            End If
            btnSubmit.Visible = True
            btnSubmitDown.Visible = True
            btnCopy.Visible = True
            txtCopyDate.Visible = True
            cv__CopyDate.Enabled = True
            ce_CopyDate.Enabled = True
            btnSave.Visible = True
            btnSaveDown.Visible = True
            Grd.Enabled = True
            txtDescription.Enabled = True
            txtTimeEntryDate.Enabled = True
            btnAddRow.Enabled = True
        ElseIf objTimesheet.StatusId.ToString = "0ba5f387-f6cd-4075-8aa9-6b0c9cc75d36" Then
            btnUnSubmit.Visible = False
            btnUnSubmitDown.Visible = False
            btnDelete.Visible = False
            btnStartTimer.Visible = False
            btnSubmit.Visible = False
            btnSubmitDown.Visible = False
            btnCopy.Visible = False
            txtCopyDate.Visible = False
            cv__CopyDate.Enabled = False
            ce_CopyDate.Enabled = False
            btnSave.Visible = False
            btnSaveDown.Visible = False
            Grd.Enabled = True
            txtDescription.Enabled = False
            txtTimeEntryDate.Enabled = False
            btnAddRow.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Parses the selected item's value as a Guid, so a value that is not in Guid format throws.
    ''' The Guid is returned only when the list has items.
    ''' </summary>
    Private Function DropDownValue(ByRef dd As DropDownList) As Guid
        If dd.Items.Count > 0 Then
            Return New Guid(dd.SelectedItem.Value)
        End If
    End Function
#End Region
End Class
