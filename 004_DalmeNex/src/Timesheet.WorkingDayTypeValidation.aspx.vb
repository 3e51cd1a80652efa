' Checks the hour and percentage values typed into the grid Grd against the limits held in
' objWorkingDayType, gathers every breach into one message and shows it as a browser alert.
' SaveGridValuesUsingWorkingDayType makes up to three passes: each data row's fourteen day cells
' against the daily limits, the last grid row's fourteen cells against the period limits, and,
' when objTimesheetSetup turns task percentages on, each data row's percentage cells against the
' daily percentage limits. ExceedsHours does every maximum-hours test by comparing whole minutes.
' A limit of zero turns its test off, and every row read must already contain the named day text
' boxes.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Drawing
Imports System.Data.SqlClient
Imports System
Imports Microsoft.VisualBasic
Imports System.Web.UI.HtmlControls
Imports System.Web
Imports Microsoft.Reporting.WebForms


Partial Public Class Timesheet
    Inherits System.Web.UI.Page

#Region "Save button click events/save functions"


    ''' <summary>
    ''' Returns True only when no enabled limit is broken. It never stops at the first breach, so
    ''' the user sees every problem at once. Each failing test appends one line to strValidation and
    ''' clears result, and nothing sets result back to True, so one failure anywhere decides the
    ''' return value. The method reads the grid and the limits but changes neither; its only side
    ''' effect is the alert it registers at the end.
    ''' </summary>
    Public Function SaveGridValuesUsingWorkingDayType() As Boolean
        ' Index of the grid's last row, which the second pass reads as the row of period totals.
        Dim TotalRowCount As Integer
        ' Starts True and is only ever set to False, so it works as an any-failure flag across all
        ' three passes.
        Dim result As Boolean = True
        ' Builds up the alert text. Each line ends with the two characters backslash and n,
        ' because Visual Basic string literals have no escape sequences. Inside the JavaScript
        ' string literal built at the end, those pairs become real line breaks in the alert.
        Dim strValidation As String = ""
        ' Shared by the data-row loop and the percentage loop. Each For statement resets it, so
        ' reusing it carries no value from one pass to the next.
        Dim i As Integer = 0

        ' Covers rows 0 through Count minus 4, which leaves the last three rows out of the daily
        ' checks. Of those three, only the final row is read later, as the totals row. With 8 grid
        ' rows, rows 0 to 4 are checked here and row 7 holds the totals. With three rows or fewer,
        ' the upper bound is below zero and the loop body never runs.
        For i = 0 To Grd.Rows.Count - 4

            Dim j As Integer = 0
            ' One text box per day of a fourteen-day span. Day k sits in grid column k plus 4, so
            ' day 1 messages use Columns(5) and day 14 messages use Columns(18).
            Dim t14, t13, t12, t11, t10, t9, t8, t7, t6, t5, t4, t3, t2, t1 As TextBox

            ' FindControl looks the box up by ID inside this row only. If the row lacks it, the
            ' variable is Nothing and the Text access below throws NullReferenceException, so
            ' every row in the checked range must contain all fourteen hour boxes.
            t1 = CType(Grd.Rows(i).FindControl("txtDay1Hours"), TextBox)
            t2 = CType(Grd.Rows(i).FindControl("txtDay2Hours"), TextBox)
            t3 = CType(Grd.Rows(i).FindControl("txtDay3Hours"), TextBox)
            t4 = CType(Grd.Rows(i).FindControl("txtDay4Hours"), TextBox)
            t5 = CType(Grd.Rows(i).FindControl("txtDay5Hours"), TextBox)
            t6 = CType(Grd.Rows(i).FindControl("txtDay6Hours"), TextBox)
            t7 = CType(Grd.Rows(i).FindControl("txtDay7Hours"), TextBox)
            t8 = CType(Grd.Rows(i).FindControl("txtDay8Hours"), TextBox)
            t9 = CType(Grd.Rows(i).FindControl("txtDay9Hours"), TextBox)
            t10 = CType(Grd.Rows(i).FindControl("txtDay10Hours"), TextBox)
            t11 = CType(Grd.Rows(i).FindControl("txtDay11Hours"), TextBox)
            t12 = CType(Grd.Rows(i).FindControl("txtDay12Hours"), TextBox)
            t13 = CType(Grd.Rows(i).FindControl("txtDay13Hours"), TextBox)
            t14 = CType(Grd.Rows(i).FindControl("txtDay14Hours"), TextBox)

            ' The mask text "__:__" marks an untouched cell and skips both tests for that day. Any
            ' other text must begin with digits before the colon, or CInt throws and the method
            ' ends in an exception instead of a message. Unlike the totals pass, "00:00" is not
            ' skipped here, so with a daily minimum of 8 a zero entry fails.
            If t1.Text <> "__:__" Then
                ' Zero means no daily minimum is set; only a nonzero value turns this test on.
                If objWorkingDayType.MinimumHoursPerDay <> 0 Then
                    ' The minimum check compares only the hour part before the colon, so minutes
                    ' are dropped. With a daily minimum of 8, "07:59" reads as 7 and fails. The
                    ' maximum check counts minutes too, so with a daily maximum of 10, "10:45" fails.
                    If CInt(t1.Text.ToString.Split(CChar(":"))(0)) < objWorkingDayType.MinimumHoursPerDay Then
                        ' The day is named by its column's header text, which goes straight into
                        ' the alert. With a minimum of 10 and a maximum of 8, "09:00" fails both
                        ' tests and adds two lines for the same column.
                        strValidation = strValidation + Grd.Columns(5).HeaderText + " Minimum Hours should be " + objWorkingDayType.MinimumHoursPerDay.ToString + "\n"
                        ' Records the failure but keeps going, so later days and rows are still
                        ' checked.
                        result = False
                    End If
                End If

                ' Zero turns the daily maximum test off. Because ExceedsHours uses a strict
                ' greater-than, a value equal to the limit, such as "10:00" with a maximum of 10,
                ' passes.
                If objWorkingDayType.MaximumHoursPerDay <> 0 Then
                    ' ExceedsHours converts both sides to minutes. For "08:30" against a maximum
                    ' of 8 it compares 510 with 480 and reports a breach.
                    If ExceedsHours(t1.Text.ToString, objWorkingDayType.MaximumHoursPerDay) Then
                        strValidation = strValidation + Grd.Columns(5).HeaderText + " Maximum Hours should be " + objWorkingDayType.MaximumHoursPerDay.ToString + "\n"
                        result = False
                    End If
                End If
            End If
            ' Day 2 of the row, reported under column 6. Each day block repeats the same two
            ' tests, so changing one day's rule means copying the change into all fourteen blocks
            ' and into the matching totals block, or the days stop behaving alike.
            If t2.Text <> "__:__" Then
                If objWorkingDayType.MinimumHoursPerDay <> 0 Then
                    ' With a minimum of 6, "12:00" gives 12 and passes. The minimum test puts no
                    ' cap on high values; that is left to the maximum test below.
                    If CInt(t2.Text.ToString.Split(CChar(":"))(0)) < objWorkingDayType.MinimumHoursPerDay Then
                        strValidation = strValidation + Grd.Columns(6).HeaderText + " Minimum Hours should be " + objWorkingDayType.MinimumHoursPerDay.ToString + "\n"
                        result = False
                    End If
                End If

                If objWorkingDayType.MaximumHoursPerDay <> 0 Then
                    If ExceedsHours(t2.Text.ToString, objWorkingDayType.MaximumHoursPerDay) Then
                        strValidation = strValidation + Grd.Columns(6).HeaderText + " Maximum Hours should be " + objWorkingDayType.MaximumHoursPerDay.ToString + "\n"
                        result = False
                    End If
                End If
            End If
            ' Day 3, column 7. A cell left as the mask is never passed to CInt, which is what
            ' keeps untouched days from throwing.
            If t3.Text <> "__:__" Then
                If objWorkingDayType.MinimumHoursPerDay <> 0 Then
                    If CInt(t3.Text.ToString.Split(CChar(":"))(0)) < objWorkingDayType.MinimumHoursPerDay Then
                        strValidation = strValidation + Grd.Columns(7).HeaderText + " Minimum Hours should be " + objWorkingDayType.MinimumHoursPerDay.ToString + "\n"
                        result = False
                    End If
                End If

                If objWorkingDayType.MaximumHoursPerDay <> 0 Then
                    If ExceedsHours(t3.Text.ToString, objWorkingDayType.MaximumHoursPerDay) Then
                        strValidation = strValidation + Grd.Columns(7).HeaderText + " Maximum Hours should be " + objWorkingDayType.MaximumHoursPerDay.ToString + "\n"
                        result = False
                    End If
                End If
            End If
            ' Day 4, column 8. CInt accepts the leading zero in "04", so two-digit hours convert
            ' normally. With a minimum of 5, "04:15" reads as 4 and adds a line.
            If t4.Text <> "__:__" Then
                If objWorkingDayType.MinimumHoursPerDay <> 0 Then
                    If CInt(t4.Text.ToString.Split(CChar(":"))(0)) < objWorkingDayType.MinimumHoursPerDay Then
                        strValidation = strValidation + Grd.Columns(8).HeaderText + " Minimum Hours should be " + objWorkingDayType.MinimumHoursPerDay.ToString + "\n"
                        result = False
                    End If
                End If

                If objWorkingDayType.MaximumHoursPerDay <> 0 Then
                    If ExceedsHours(t4.Text.ToString, objWorkingDayType.MaximumHoursPerDay) Then
                        strValidation = strValidation + Grd.Columns(8).HeaderText + " Maximum Hours should be " + objWorkingDayType.MaximumHoursPerDay.ToString + "\n"
                        result = False
                    End If
                End If
            End If
            ' Day 5, column 9. The message does not name the row, so when the same day fails on
            ' several rows, several identical lines are added.
            If t5.Text <> "__:__" Then
                If objWorkingDayType.MinimumHoursPerDay <> 0 Then
                    If CInt(t5.Text.ToString.Split(CChar(":"))(0)) < objWorkingDayType.MinimumHoursPerDay Then
                        strValidation = strValidation + Grd.Columns(9).HeaderText + " Minimum Hours should be " + objWorkingDayType.MinimumHoursPerDay.ToString + "\n"
                        result = False
                    End If
                End If

                If objWorkingDayType.MaximumHoursPerDay <> 0 Then
                    If ExceedsHours(t5.Text.ToString, objWorkingDayType.MaximumHoursPerDay) Then
                        strValidation = strValidation + Grd.Columns(9).HeaderText + " Maximum Hours should be " + objWorkingDayType.MaximumHoursPerDay.ToString + "\n"
                        result = False
                    End If
                End If
            End If
            ' Day 6, column 10. Both limits are read from objWorkingDayType at every test, and
            ' this method never writes them, so the rules come entirely from that object's state
            ' when the method is called.
            If t6.Text <> "__:__" Then
                If objWorkingDayType.MinimumHoursPerDay <> 0 Then
                    If CInt(t6.Text.ToString.Split(CChar(":"))(0)) < objWorkingDayType.MinimumHoursPerDay Then
                        strValidation = strValidation + Grd.Columns(10).HeaderText + " Minimum Hours should be " + objWorkingDayType.MinimumHoursPerDay.ToString + "\n"
                        result = False
                    End If
                End If

                If objWorkingDayType.MaximumHoursPerDay <> 0 Then
                    If ExceedsHours(t6.Text.ToString, objWorkingDayType.MaximumHoursPerDay) Then
                        strValidation = strValidation + Grd.Columns(10).HeaderText + " Maximum Hours should be " + objWorkingDayType.MaximumHoursPerDay.ToString + "\n"
                        result = False
                    End If
                End If
            End If
            ' Day 7, column 11. An entry such as "7:30" without the leading zero still splits
            ' cleanly, because Split depends only on where the colon is.
            If t7.Text <> "__:__" Then
                If objWorkingDayType.MinimumHoursPerDay <> 0 Then
                    If CInt(t7.Text.ToString.Split(CChar(":"))(0)) < objWorkingDayType.MinimumHoursPerDay Then
                        strValidation = strValidation + Grd.Columns(11).HeaderText + " Minimum Hours should be " + objWorkingDayType.MinimumHoursPerDay.ToString + "\n"
                        result = False
                    End If
                End If

                If objWorkingDayType.MaximumHoursPerDay <> 0 Then
                    If ExceedsHours(t7.Text.ToString, objWorkingDayType.MaximumHoursPerDay) Then
                        strValidation = strValidation + Grd.Columns(11).HeaderText + " Maximum Hours should be " + objWorkingDayType.MaximumHoursPerDay.ToString + "\n"
                        result = False
                    End If
                End If
            End If
            ' Day 8, column 12. With a daily minimum of 4 and a maximum of 9, "03:00" adds the
            ' minimum line, "09:30" adds the maximum line (570 > 540), and "09:00" passes both.
            If t8.Text <> "__:__" Then
                If objWorkingDayType.MinimumHoursPerDay <> 0 Then
                    If CInt(t8.Text.ToString.Split(CChar(":"))(0)) < objWorkingDayType.MinimumHoursPerDay Then
                        strValidation = strValidation + Grd.Columns(12).HeaderText + " Minimum Hours should be " + objWorkingDayType.MinimumHoursPerDay.ToString + "\n"
                        result = False
                    End If
                End If

                If objWorkingDayType.MaximumHoursPerDay <> 0 Then
                    If ExceedsHours(t8.Text.ToString, objWorkingDayType.MaximumHoursPerDay) Then
                        strValidation = strValidation + Grd.Columns(12).HeaderText + " Maximum Hours should be " + objWorkingDayType.MaximumHoursPerDay.ToString + "\n"
                        result = False
                    End If
                End If
            End If
            ' Day 9, column 13. A maximum of zero leaves only the minimum test, so with a minimum
            ' of 8 and no maximum, "23:59" passes.
            If t9.Text <> "__:__" Then
                If objWorkingDayType.MinimumHoursPerDay <> 0 Then
                    If CInt(t9.Text.ToString.Split(CChar(":"))(0)) < objWorkingDayType.MinimumHoursPerDay Then
                        strValidation = strValidation + Grd.Columns(13).HeaderText + " Minimum Hours should be " + objWorkingDayType.MinimumHoursPerDay.ToString + "\n"
                        result = False
                    End If
                End If

                If objWorkingDayType.MaximumHoursPerDay <> 0 Then
                    If ExceedsHours(t9.Text.ToString, objWorkingDayType.MaximumHoursPerDay) Then
                        strValidation = strValidation + Grd.Columns(13).HeaderText + " Maximum Hours should be " + objWorkingDayType.MaximumHoursPerDay.ToString + "\n"
                        result = False
                    End If
                End If
            End If
            ' Day 10, column 14. A fractional maximum such as 8.5 becomes 510 minutes inside
            ' ExceedsHours, so "08:30" passes and "08:31" fails.
            If t10.Text <> "__:__" Then
                If objWorkingDayType.MinimumHoursPerDay <> 0 Then
                    If CInt(t10.Text.ToString.Split(CChar(":"))(0)) < objWorkingDayType.MinimumHoursPerDay Then
                        strValidation = strValidation + Grd.Columns(14).HeaderText + " Minimum Hours should be " + objWorkingDayType.MinimumHoursPerDay.ToString + "\n"
                        result = False
                    End If
                End If

                If objWorkingDayType.MaximumHoursPerDay <> 0 Then
                    If ExceedsHours(t10.Text.ToString, objWorkingDayType.MaximumHoursPerDay) Then
                        strValidation = strValidation + Grd.Columns(14).HeaderText + " Maximum Hours should be " + objWorkingDayType.MaximumHoursPerDay.ToString + "\n"
                        result = False
                    End If
                End If
            End If
            ' Day 11, column 15. Within a day the minimum test runs before the maximum test, which
            ' fixes the order of that day's lines in the alert.
            If t11.Text <> "__:__" Then
                If objWorkingDayType.MinimumHoursPerDay <> 0 Then
                    If CInt(t11.Text.ToString.Split(CChar(":"))(0)) < objWorkingDayType.MinimumHoursPerDay Then
                        strValidation = strValidation + Grd.Columns(15).HeaderText + " Minimum Hours should be " + objWorkingDayType.MinimumHoursPerDay.ToString + "\n"
                        result = False
                    End If
                End If

                If objWorkingDayType.MaximumHoursPerDay <> 0 Then
                    If ExceedsHours(t11.Text.ToString, objWorkingDayType.MaximumHoursPerDay) Then
                        strValidation = strValidation + Grd.Columns(15).HeaderText + " Maximum Hours should be " + objWorkingDayType.MaximumHoursPerDay.ToString + "\n"
                        result = False
                    End If
                End If
            End If
            ' Day 12, column 16. Lines are added in row order and, within a row, in day order, so
            ' the alert lists all of row 0's days before row 1's.
            If t12.Text <> "__:__" Then
                If objWorkingDayType.MinimumHoursPerDay <> 0 Then
                    If CInt(t12.Text.ToString.Split(CChar(":"))(0)) < objWorkingDayType.MinimumHoursPerDay Then
                        strValidation = strValidation + Grd.Columns(16).HeaderText + " Minimum Hours should be " + objWorkingDayType.MinimumHoursPerDay.ToString + "\n"
                        result = False
                    End If
                End If

                If objWorkingDayType.MaximumHoursPerDay <> 0 Then
                    If ExceedsHours(t12.Text.ToString, objWorkingDayType.MaximumHoursPerDay) Then
                        strValidation = strValidation + Grd.Columns(16).HeaderText + " Maximum Hours should be " + objWorkingDayType.MaximumHoursPerDay.ToString + "\n"
                        result = False
                    End If
                End If
            End If
            ' Day 13, column 17. The row index i stays the same for all fourteen blocks, so every
            ' test in one iteration reads the same grid row.
            If t13.Text <> "__:__" Then
                If objWorkingDayType.MinimumHoursPerDay <> 0 Then
                    If CInt(t13.Text.ToString.Split(CChar(":"))(0)) < objWorkingDayType.MinimumHoursPerDay Then
                        strValidation = strValidation + Grd.Columns(17).HeaderText + " Minimum Hours should be " + objWorkingDayType.MinimumHoursPerDay.ToString + "\n"
                        result = False
                    End If
                End If

                If objWorkingDayType.MaximumHoursPerDay <> 0 Then
                    If ExceedsHours(t13.Text.ToString, objWorkingDayType.MaximumHoursPerDay) Then
                        strValidation = strValidation + Grd.Columns(17).HeaderText + " Maximum Hours should be " + objWorkingDayType.MaximumHoursPerDay.ToString + "\n"
                        result = False
                    End If
                End If
            End If
            ' Day 14, column 18, the last column checked here. No grid column after 18 is read by
            ' this method.
            If t14.Text <> "__:__" Then
                If objWorkingDayType.MinimumHoursPerDay <> 0 Then
                    If CInt(t14.Text.ToString.Split(CChar(":"))(0)) < objWorkingDayType.MinimumHoursPerDay Then
                        strValidation = strValidation + Grd.Columns(18).HeaderText + " Minimum Hours should be " + objWorkingDayType.MinimumHoursPerDay.ToString + "\n"
                        result = False
                    End If
                End If

                If objWorkingDayType.MaximumHoursPerDay <> 0 Then
                    If ExceedsHours(t14.Text.ToString, objWorkingDayType.MaximumHoursPerDay) Then
                        strValidation = strValidation + Grd.Columns(18).HeaderText + " Maximum Hours should be " + objWorkingDayType.MaximumHoursPerDay.ToString + "\n"
                        result = False
                    End If
                End If
            End If
        Next


        ' Blank line between the daily messages and the period messages in the alert. It is
        ' appended whether or not any daily test failed.
        strValidation = strValidation + "\n"

        ' The last grid row is taken as the period totals row. With an empty grid this index is
        ' -1, and reading Rows(-1) throws.
        TotalRowCount = Grd.Rows.Count - 1
        ' Separate variables for the totals row's fourteen boxes. They use the same IDs as the
        ' data rows, so the total for day k again maps to column k plus 4.
        Dim txt01, txt02, txt03, txt04, txt05, txt06, txt07, txt08, txt09, txt10, txt11, txt12, txt13, txt14 As TextBox
        txt01 = CType(Grd.Rows(TotalRowCount).FindControl("txtDay1Hours"), TextBox)
        txt02 = CType(Grd.Rows(TotalRowCount).FindControl("txtDay2Hours"), TextBox)
        txt03 = CType(Grd.Rows(TotalRowCount).FindControl("txtDay3Hours"), TextBox)
        txt04 = CType(Grd.Rows(TotalRowCount).FindControl("txtDay4Hours"), TextBox)
        txt05 = CType(Grd.Rows(TotalRowCount).FindControl("txtDay5Hours"), TextBox)
        txt06 = CType(Grd.Rows(TotalRowCount).FindControl("txtDay6Hours"), TextBox)
        txt07 = CType(Grd.Rows(TotalRowCount).FindControl("txtDay7Hours"), TextBox)
        txt08 = CType(Grd.Rows(TotalRowCount).FindControl("txtDay8Hours"), TextBox)
        txt09 = CType(Grd.Rows(TotalRowCount).FindControl("txtDay9Hours"), TextBox)
        txt10 = CType(Grd.Rows(TotalRowCount).FindControl("txtDay10Hours"), TextBox)
        txt11 = CType(Grd.Rows(TotalRowCount).FindControl("txtDay11Hours"), TextBox)
        txt12 = CType(Grd.Rows(TotalRowCount).FindControl("txtDay12Hours"), TextBox)
        txt13 = CType(Grd.Rows(TotalRowCount).FindControl("txtDay13Hours"), TextBox)
        txt14 = CType(Grd.Rows(TotalRowCount).FindControl("txtDay14Hours"), TextBox)


        ' Both the mask and "00:00" skip the period tests here, so a day whose total is zero never
        ' triggers a period minimum. The daily pass, by contrast, tests zero entries.
        If txt01.Text <> "__:__" And txt01.Text <> "00:00" Then
            ' Like the daily minimum, the period minimum reads only the hours before the colon.
            ' With a period minimum of 40, "39:50" reads as 39 and fails.
            If objWorkingDayType.MinimumHoursPerPeriod <> 0 Then
                If CInt(txt01.Text.ToString.Split(CChar(":"))(0)) < objWorkingDayType.MinimumHoursPerPeriod Then
                    ' Period messages include the word Total, which sets them apart from daily
                    ' messages shown under the same column header.
                    strValidation = strValidation + Grd.Columns(5).HeaderText + " Total Minimum Hours should be " + objWorkingDayType.MinimumHoursPerPeriod.ToString + "\n"
                    result = False
                End If
            End If

            If objWorkingDayType.MaximumHoursPerPeriod <> 0 Then

                ' Hours and minutes are both counted here. With a period maximum of 40, "40:30"
                ' fails.
                If ExceedsHours(txt01.Text.ToString, objWorkingDayType.MaximumHoursPerPeriod) Then
                    strValidation = strValidation + Grd.Columns(5).HeaderText + " Total Maximum Hours should be " + objWorkingDayType.MaximumHoursPerPeriod.ToString + "\n"
                    result = False
                End If
            End If
        End If

        ' Day 2 total, column 6. Period limits come from the per-period properties, separate from
        ' the daily ones, so a day can pass its daily tests on every row and still fail here.
        If txt02.Text <> "__:__" And txt02.Text <> "00:00" Then
            If objWorkingDayType.MinimumHoursPerPeriod <> 0 Then
                If CInt(txt02.Text.ToString.Split(CChar(":"))(0)) < objWorkingDayType.MinimumHoursPerPeriod Then
                    strValidation = strValidation + Grd.Columns(6).HeaderText + " Total Minimum Hours should be " + objWorkingDayType.MinimumHoursPerPeriod.ToString + "\n"
                    result = False
                End If
            End If

            If objWorkingDayType.MaximumHoursPerPeriod <> 0 Then

                If ExceedsHours(txt02.Text.ToString, objWorkingDayType.MaximumHoursPerPeriod) Then
                    strValidation = strValidation + Grd.Columns(6).HeaderText + " Total Maximum Hours should be " + objWorkingDayType.MaximumHoursPerPeriod.ToString + "\n"
                    result = False
                End If
            End If
        End If

        ' Day 3 total, column 7. This pass runs once, not once per row, so each day adds at most
        ' two period lines.
        If txt03.Text <> "__:__" And txt03.Text <> "00:00" Then
            If objWorkingDayType.MinimumHoursPerPeriod <> 0 Then
                If CInt(txt03.Text.ToString.Split(CChar(":"))(0)) < objWorkingDayType.MinimumHoursPerPeriod Then
                    strValidation = strValidation + Grd.Columns(7).HeaderText + " Total Minimum Hours should be " + objWorkingDayType.MinimumHoursPerPeriod.ToString + "\n"
                    result = False
                End If
            End If

            If objWorkingDayType.MaximumHoursPerPeriod <> 0 Then

                If ExceedsHours(txt03.Text.ToString, objWorkingDayType.MaximumHoursPerPeriod) Then
                    strValidation = strValidation + Grd.Columns(7).HeaderText + " Total Maximum Hours should be " + objWorkingDayType.MaximumHoursPerPeriod.ToString + "\n"
                    result = False
                End If
            End If
        End If

        ' Day 4 total, column 8. With a period maximum of 40, "40:00" gives 2400 minutes, which is
        ' not above 2400, so it passes.
        If txt04.Text <> "__:__" And txt04.Text <> "00:00" Then
            If objWorkingDayType.MinimumHoursPerPeriod <> 0 Then
                If CInt(txt04.Text.ToString.Split(CChar(":"))(0)) < objWorkingDayType.MinimumHoursPerPeriod Then
                    strValidation = strValidation + Grd.Columns(8).HeaderText + " Total Minimum Hours should be " + objWorkingDayType.MinimumHoursPerPeriod.ToString + "\n"
                    result = False
                End If
            End If

            If objWorkingDayType.MaximumHoursPerPeriod <> 0 Then

                If ExceedsHours(txt04.Text.ToString, objWorkingDayType.MaximumHoursPerPeriod) Then
                    strValidation = strValidation + Grd.Columns(8).HeaderText + " Total Maximum Hours should be " + objWorkingDayType.MaximumHoursPerPeriod.ToString + "\n"
                    result = False
                End If
            End If
        End If

        ' Day 5 total, column 9. CInt reads however many digits come before the colon, so a total
        ' such as "120:00" is read as 120 hours.
        If txt05.Text <> "__:__" And txt05.Text <> "00:00" Then
            If objWorkingDayType.MinimumHoursPerPeriod <> 0 Then
                If CInt(txt05.Text.ToString.Split(CChar(":"))(0)) < objWorkingDayType.MinimumHoursPerPeriod Then
                    strValidation = strValidation + Grd.Columns(9).HeaderText + " Total Minimum Hours should be " + objWorkingDayType.MinimumHoursPerPeriod.ToString + "\n"
                    result = False
                End If
            End If

            If objWorkingDayType.MaximumHoursPerPeriod <> 0 Then

                If ExceedsHours(txt05.Text.ToString, objWorkingDayType.MaximumHoursPerPeriod) Then
                    strValidation = strValidation + Grd.Columns(9).HeaderText + " Total Maximum Hours should be " + objWorkingDayType.MaximumHoursPerPeriod.ToString + "\n"
                    result = False
                End If
            End If
        End If

        ' Day 6 total, column 10. With both period limits set to zero, this whole pass does
        ' nothing but look up the boxes and read their text.
        If txt06.Text <> "__:__" And txt06.Text <> "00:00" Then
            If objWorkingDayType.MinimumHoursPerPeriod <> 0 Then
                If CInt(txt06.Text.ToString.Split(CChar(":"))(0)) < objWorkingDayType.MinimumHoursPerPeriod Then
                    strValidation = strValidation + Grd.Columns(10).HeaderText + " Total Minimum Hours should be " + objWorkingDayType.MinimumHoursPerPeriod.ToString + "\n"
                    result = False
                End If
            End If

            If objWorkingDayType.MaximumHoursPerPeriod <> 0 Then

                If ExceedsHours(txt06.Text.ToString, objWorkingDayType.MaximumHoursPerPeriod) Then
                    strValidation = strValidation + Grd.Columns(10).HeaderText + " Total Maximum Hours should be " + objWorkingDayType.MaximumHoursPerPeriod.ToString + "\n"
                    result = False
                End If
            End If
        End If

        ' Day 7 total, column 11. The totals row is read as text, so the tests use whatever it
        ' shows at post-back. This method does not work out the totals from the data rows.
        If txt07.Text <> "__:__" And txt07.Text <> "00:00" Then
            If objWorkingDayType.MinimumHoursPerPeriod <> 0 Then
                If CInt(txt07.Text.ToString.Split(CChar(":"))(0)) < objWorkingDayType.MinimumHoursPerPeriod Then
                    strValidation = strValidation + Grd.Columns(11).HeaderText + " Total Minimum Hours should be " + objWorkingDayType.MinimumHoursPerPeriod.ToString + "\n"
                    result = False
                End If
            End If

            If objWorkingDayType.MaximumHoursPerPeriod <> 0 Then

                If ExceedsHours(txt07.Text.ToString, objWorkingDayType.MaximumHoursPerPeriod) Then
                    strValidation = strValidation + Grd.Columns(11).HeaderText + " Total Maximum Hours should be " + objWorkingDayType.MaximumHoursPerPeriod.ToString + "\n"
                    result = False
                End If
            End If
        End If

        ' Day 8 total, column 12. With a period minimum of 20, "20:00" passes and "19:59" fails,
        ' because the minutes are dropped before the comparison.
        If txt08.Text <> "__:__" And txt08.Text <> "00:00" Then
            If objWorkingDayType.MinimumHoursPerPeriod <> 0 Then
                If CInt(txt08.Text.ToString.Split(CChar(":"))(0)) < objWorkingDayType.MinimumHoursPerPeriod Then
                    strValidation = strValidation + Grd.Columns(12).HeaderText + " Total Minimum Hours should be " + objWorkingDayType.MinimumHoursPerPeriod.ToString + "\n"
                    result = False
                End If
            End If

            If objWorkingDayType.MaximumHoursPerPeriod <> 0 Then

                If ExceedsHours(txt08.Text.ToString, objWorkingDayType.MaximumHoursPerPeriod) Then
                    strValidation = strValidation + Grd.Columns(12).HeaderText + " Total Maximum Hours should be " + objWorkingDayType.MaximumHoursPerPeriod.ToString + "\n"
                    result = False
                End If
            End If
        End If

        ' Day 9 total, column 13. A masked total skips the tests in the same way as a zero total,
        ' and no message is added for it.
        If txt09.Text <> "__:__" And txt09.Text <> "00:00" Then
            If objWorkingDayType.MinimumHoursPerPeriod <> 0 Then
                If CInt(txt09.Text.ToString.Split(CChar(":"))(0)) < objWorkingDayType.MinimumHoursPerPeriod Then
                    strValidation = strValidation + Grd.Columns(13).HeaderText + " Total Minimum Hours should be " + objWorkingDayType.MinimumHoursPerPeriod.ToString + "\n"
                    result = False
                End If
            End If

            If objWorkingDayType.MaximumHoursPerPeriod <> 0 Then

                If ExceedsHours(txt09.Text.ToString, objWorkingDayType.MaximumHoursPerPeriod) Then
                    strValidation = strValidation + Grd.Columns(13).HeaderText + " Total Maximum Hours should be " + objWorkingDayType.MaximumHoursPerPeriod.ToString + "\n"
                    result = False
                End If
            End If
        End If

        ' Day 10 total, column 14. With a period minimum of 30 and a maximum of 45, "46:10" adds
        ' only the maximum line, since 2770 > 2700.
        If txt10.Text <> "__:__" And txt10.Text <> "00:00" Then
            If objWorkingDayType.MinimumHoursPerPeriod <> 0 Then
                If CInt(txt10.Text.ToString.Split(CChar(":"))(0)) < objWorkingDayType.MinimumHoursPerPeriod Then
                    strValidation = strValidation + Grd.Columns(14).HeaderText + " Total Minimum Hours should be " + objWorkingDayType.MinimumHoursPerPeriod.ToString + "\n"
                    result = False
                End If
            End If

            If objWorkingDayType.MaximumHoursPerPeriod <> 0 Then

                If ExceedsHours(txt10.Text.ToString, objWorkingDayType.MaximumHoursPerPeriod) Then
                    strValidation = strValidation + Grd.Columns(14).HeaderText + " Total Maximum Hours should be " + objWorkingDayType.MaximumHoursPerPeriod.ToString + "\n"
                    result = False
                End If
            End If
        End If

        ' Day 11 total, column 15. All period lines come after every daily line and the blank
        ' separator, so the two groups stay apart in the alert.
        If txt11.Text <> "__:__" And txt11.Text <> "00:00" Then
            If objWorkingDayType.MinimumHoursPerPeriod <> 0 Then
                If CInt(txt11.Text.ToString.Split(CChar(":"))(0)) < objWorkingDayType.MinimumHoursPerPeriod Then
                    strValidation = strValidation + Grd.Columns(15).HeaderText + " Total Minimum Hours should be " + objWorkingDayType.MinimumHoursPerPeriod.ToString + "\n"
                    result = False
                End If
            End If

            If objWorkingDayType.MaximumHoursPerPeriod <> 0 Then

                If ExceedsHours(txt11.Text.ToString, objWorkingDayType.MaximumHoursPerPeriod) Then
                    strValidation = strValidation + Grd.Columns(15).HeaderText + " Total Maximum Hours should be " + objWorkingDayType.MaximumHoursPerPeriod.ToString + "\n"
                    result = False
                End If
            End If
        End If

        ' Day 12 total, column 16. Text that is not the mask or "00:00" but has no digits before
        ' the colon makes CInt throw here, just as in the daily pass.
        If txt12.Text <> "__:__" And txt12.Text <> "00:00" Then
            If objWorkingDayType.MinimumHoursPerPeriod <> 0 Then
                If CInt(txt12.Text.ToString.Split(CChar(":"))(0)) < objWorkingDayType.MinimumHoursPerPeriod Then
                    strValidation = strValidation + Grd.Columns(16).HeaderText + " Total Minimum Hours should be " + objWorkingDayType.MinimumHoursPerPeriod.ToString + "\n"
                    result = False
                End If
            End If

            If objWorkingDayType.MaximumHoursPerPeriod <> 0 Then

                If ExceedsHours(txt12.Text.ToString, objWorkingDayType.MaximumHoursPerPeriod) Then
                    strValidation = strValidation + Grd.Columns(16).HeaderText + " Total Maximum Hours should be " + objWorkingDayType.MaximumHoursPerPeriod.ToString + "\n"
                    result = False
                End If
            End If
        End If

        ' Day 13 total, column 17. Both period tests take the same totals text, one through CInt
        ' on the hour part and one through ExceedsHours on hours and minutes.
        If txt13.Text <> "__:__" And txt13.Text <> "00:00" Then
            If objWorkingDayType.MinimumHoursPerPeriod <> 0 Then
                If CInt(txt13.Text.ToString.Split(CChar(":"))(0)) < objWorkingDayType.MinimumHoursPerPeriod Then
                    strValidation = strValidation + Grd.Columns(17).HeaderText + " Total Minimum Hours should be " + objWorkingDayType.MinimumHoursPerPeriod.ToString + "\n"
                    result = False
                End If
            End If

            If objWorkingDayType.MaximumHoursPerPeriod <> 0 Then

                If ExceedsHours(txt13.Text.ToString, objWorkingDayType.MaximumHoursPerPeriod) Then
                    strValidation = strValidation + Grd.Columns(17).HeaderText + " Total Maximum Hours should be " + objWorkingDayType.MaximumHoursPerPeriod.ToString + "\n"
                    result = False
                End If
            End If
        End If

        ' Day 14 total, column 18, the last period test. It ends the second pass.
        If txt14.Text <> "__:__" And txt14.Text <> "00:00" Then
            If objWorkingDayType.MinimumHoursPerPeriod <> 0 Then
                If CInt(txt14.Text.ToString.Split(CChar(":"))(0)) < objWorkingDayType.MinimumHoursPerPeriod Then
                    strValidation = strValidation + Grd.Columns(18).HeaderText + " Total Minimum Hours should be " + objWorkingDayType.MinimumHoursPerPeriod.ToString + "\n"
                    result = False
                End If
            End If

            If objWorkingDayType.MaximumHoursPerPeriod <> 0 Then

                If ExceedsHours(txt14.Text.ToString, objWorkingDayType.MaximumHoursPerPeriod) Then
                    strValidation = strValidation + Grd.Columns(18).HeaderText + " Total Maximum Hours should be " + objWorkingDayType.MaximumHoursPerPeriod.ToString + "\n"
                    result = False
                End If
            End If

        End If

        ' Second separator, placed before any percentage messages. Like the first, it is appended
        ' even when nothing failed.
        strValidation = strValidation + "\n"

        ' The percentage pass runs only when the setup flag is set. Otherwise values in the
        ' percentage boxes are never read and cannot change result.
        If objTimesheetSetup.ShowTaskPercentageInTimesheet = True Then
            ' Uses the same row range as the hours pass, so the last three grid rows get no
            ' percentage tests.
            For i = 0 To Grd.Rows.Count - 4

                Dim t14, t13, t12, t11, t10, t9, t8, t7, t6, t5, t4, t3, t2, t1 As TextBox

                ' The percentage boxes use IDs from txtDay1Per to txtDay14Per and are read as
                ' whole numbers. Like the hour boxes, each one must exist in every checked row or
                ' the Text access throws.
                t1 = CType(Grd.Rows(i).FindControl("txtDay1Per"), TextBox)
                t2 = CType(Grd.Rows(i).FindControl("txtDay2Per"), TextBox)
                t3 = CType(Grd.Rows(i).FindControl("txtDay3Per"), TextBox)
                t4 = CType(Grd.Rows(i).FindControl("txtDay4Per"), TextBox)
                t5 = CType(Grd.Rows(i).FindControl("txtDay5Per"), TextBox)
                t6 = CType(Grd.Rows(i).FindControl("txtDay6Per"), TextBox)
                t7 = CType(Grd.Rows(i).FindControl("txtDay7Per"), TextBox)
                t8 = CType(Grd.Rows(i).FindControl("txtDay8Per"), TextBox)
                t9 = CType(Grd.Rows(i).FindControl("txtDay9Per"), TextBox)
                t10 = CType(Grd.Rows(i).FindControl("txtDay10Per"), TextBox)
                t11 = CType(Grd.Rows(i).FindControl("txtDay11Per"), TextBox)
                t12 = CType(Grd.Rows(i).FindControl("txtDay12Per"), TextBox)
                t13 = CType(Grd.Rows(i).FindControl("txtDay13Per"), TextBox)
                t14 = CType(Grd.Rows(i).FindControl("txtDay14Per"), TextBox)

                ' An empty box skips the day. These boxes have no mask, so the empty string is the
                ' untouched value. Text that CInt cannot convert throws instead of adding a
                ' message.
                If t1.Text <> "" Then
                    If objWorkingDayType.MinimumPercentagePerDay <> 0 Then
                        ' The minimum test converts the whole text. With a minimum of 10, "5"
                        ' fails and "10" passes.
                        If CInt(t1.Text.ToString) < objWorkingDayType.MinimumPercentagePerDay Then
                            strValidation = strValidation + Grd.Columns(5).HeaderText + " Minimum Percentage should be " + objWorkingDayType.MinimumPercentagePerDay.ToString + "\n"
                            result = False
                        End If
                    End If

                    If objWorkingDayType.MaximumPercentagePerDay <> 0 Then
                        ' The maximum test splits on a colon first. When the text has no colon,
                        ' the split returns the whole string, so this reads the same number as the
                        ' minimum test. With a maximum of 100, "120" fails and "100" passes.
                        If CInt(t1.Text.ToString.Split(CChar(":"))(0)) > objWorkingDayType.MaximumPercentagePerDay Then
                            strValidation = strValidation + Grd.Columns(5).HeaderText + " Maximum Percentage should be " + objWorkingDayType.MaximumPercentagePerDay.ToString + "\n"
                            result = False
                        End If
                    End If
                End If


                ' Day 2 percentage, column 6. Equal values pass both tests, because the
                ' comparisons are strict.
                If t2.Text <> "" Then
                    If objWorkingDayType.MinimumPercentagePerDay <> 0 Then
                        If CInt(t2.Text.ToString) < objWorkingDayType.MinimumPercentagePerDay Then
                            strValidation = strValidation + Grd.Columns(6).HeaderText + " Minimum Percentage should be " + objWorkingDayType.MinimumPercentagePerDay.ToString + "\n"
                            result = False
                        End If
                    End If

                    If objWorkingDayType.MaximumPercentagePerDay <> 0 Then
                        If CInt(t2.Text.ToString.Split(CChar(":"))(0)) > objWorkingDayType.MaximumPercentagePerDay Then
                            strValidation = strValidation + Grd.Columns(6).HeaderText + " Maximum Percentage should be " + objWorkingDayType.MaximumPercentagePerDay.ToString + "\n"
                            result = False
                        End If
                    End If
                End If

                ' Day 3 percentage, column 7. A minimum of zero turns off the lower bound, so "0"
                ' is accepted whenever only a maximum is set.
                If t3.Text <> "" Then
                    If objWorkingDayType.MinimumPercentagePerDay <> 0 Then
                        If CInt(t3.Text.ToString) < objWorkingDayType.MinimumPercentagePerDay Then
                            strValidation = strValidation + Grd.Columns(7).HeaderText + " Minimum Percentage should be " + objWorkingDayType.MinimumPercentagePerDay.ToString + "\n"
                            result = False
                        End If
                    End If

                    If objWorkingDayType.MaximumPercentagePerDay <> 0 Then
                        If CInt(t3.Text.ToString.Split(CChar(":"))(0)) > objWorkingDayType.MaximumPercentagePerDay Then
                            strValidation = strValidation + Grd.Columns(7).HeaderText + " Maximum Percentage should be " + objWorkingDayType.MaximumPercentagePerDay.ToString + "\n"
                            result = False
                        End If
                    End If
                End If

                ' Day 4 percentage, column 8. With a minimum of 10 and a maximum of 50, "5" adds
                ' the minimum line, "60" adds the maximum line, and "50" passes.
                If t4.Text <> "" Then
                    If objWorkingDayType.MinimumPercentagePerDay <> 0 Then

                        If CInt(t4.Text.ToString) < objWorkingDayType.MinimumPercentagePerDay Then
                            strValidation = strValidation + Grd.Columns(8).HeaderText + " Minimum Percentage should be " + objWorkingDayType.MinimumPercentagePerDay.ToString + "\n"
                            result = False
                        End If
                    End If

                    If objWorkingDayType.MaximumPercentagePerDay <> 0 Then
                        If CInt(t4.Text.ToString.Split(CChar(":"))(0)) > objWorkingDayType.MaximumPercentagePerDay Then
                            strValidation = strValidation + Grd.Columns(8).HeaderText + " Maximum Percentage should be " + objWorkingDayType.MaximumPercentagePerDay.ToString + "\n"
                            result = False
                        End If
                    End If
                End If

                ' Day 5 percentage, column 9. Percentages are tested only against daily limits;
                ' this method checks no period total of percentages.
                If t5.Text <> "" Then
                    If objWorkingDayType.MinimumPercentagePerDay <> 0 Then
                        If CInt(t5.Text.ToString) < objWorkingDayType.MinimumPercentagePerDay Then
                            strValidation = strValidation + Grd.Columns(9).HeaderText + " Minimum Percentage should be " + objWorkingDayType.MinimumPercentagePerDay.ToString + "\n"
                            result = False
                        End If
                    End If
                    If objWorkingDayType.MaximumPercentagePerDay <> 0 Then
                        If CInt(t5.Text.ToString.Split(CChar(":"))(0)) > objWorkingDayType.MaximumPercentagePerDay Then
                            strValidation = strValidation + Grd.Columns(9).HeaderText + " Maximum Percentage should be " + objWorkingDayType.MaximumPercentagePerDay.ToString + "\n"
                            result = False
                        End If
                    End If
                End If

                ' Day 6 percentage, column 10. Each row's value is checked on its own; values are
                ' not added up across rows for the same day.
                If t6.Text <> "" Then
                    If objWorkingDayType.MinimumPercentagePerDay <> 0 Then
                        If CInt(t6.Text.ToString) < objWorkingDayType.MinimumPercentagePerDay Then
                            strValidation = strValidation + Grd.Columns(10).HeaderText + " Minimum Percentage should be " + objWorkingDayType.MinimumPercentagePerDay.ToString + "\n"
                            result = False
                        End If
                    End If
                    If objWorkingDayType.MaximumPercentagePerDay <> 0 Then
                        If CInt(t6.Text.ToString.Split(CChar(":"))(0)) > objWorkingDayType.MaximumPercentagePerDay Then
                            strValidation = strValidation + Grd.Columns(10).HeaderText + " Maximum Percentage should be " + objWorkingDayType.MaximumPercentagePerDay.ToString + "\n"
                            result = False
                        End If
                    End If
                End If

                ' Day 7 percentage, column 11. Text such as "-5" converts to a negative number,
                ' and with any positive minimum it fails the minimum test.
                If t7.Text <> "" Then
                    If objWorkingDayType.MinimumPercentagePerDay <> 0 Then
                        If CInt(t7.Text.ToString) < objWorkingDayType.MinimumPercentagePerDay Then
                            strValidation = strValidation + Grd.Columns(11).HeaderText + " Minimum Percentage should be " + objWorkingDayType.MinimumPercentagePerDay.ToString + "\n"
                            result = False
                        End If
                    End If

                    If objWorkingDayType.MaximumPercentagePerDay <> 0 Then
                        If CInt(t7.Text.ToString.Split(CChar(":"))(0)) > objWorkingDayType.MaximumPercentagePerDay Then
                            strValidation = strValidation + Grd.Columns(11).HeaderText + " Maximum Percentage should be " + objWorkingDayType.MaximumPercentagePerDay.ToString + "\n"
                            result = False
                        End If
                    End If
                End If

                ' Day 8 percentage, column 12. The hour and percentage tests for the same day and
                ' row are independent, so a row can fail one and pass the other.
                If t8.Text <> "" Then
                    If objWorkingDayType.MinimumPercentagePerDay <> 0 Then
                        If CInt(t8.Text.ToString) < objWorkingDayType.MinimumPercentagePerDay Then
                            strValidation = strValidation + Grd.Columns(12).HeaderText + " Minimum Percentage should be " + objWorkingDayType.MinimumPercentagePerDay.ToString + "\n"
                            result = False
                        End If
                    End If

                    If objWorkingDayType.MaximumPercentagePerDay <> 0 Then
                        If CInt(t8.Text.ToString.Split(CChar(":"))(0)) > objWorkingDayType.MaximumPercentagePerDay Then
                            strValidation = strValidation + Grd.Columns(12).HeaderText + " Maximum Percentage should be " + objWorkingDayType.MaximumPercentagePerDay.ToString + "\n"
                            result = False
                        End If
                    End If
                End If

                ' Day 9 percentage, column 13. The message says Percentage rather than Hours,
                ' which separates these lines from the hour lines under the same header.
                If t9.Text <> "" Then
                    If objWorkingDayType.MinimumPercentagePerDay <> 0 Then
                        If CInt(t9.Text.ToString) < objWorkingDayType.MinimumPercentagePerDay Then
                            strValidation = strValidation + Grd.Columns(13).HeaderText + " Minimum Percentage should be " + objWorkingDayType.MinimumPercentagePerDay.ToString + "\n"
                            result = False
                        End If
                    End If

                    If objWorkingDayType.MaximumPercentagePerDay <> 0 Then
                        If CInt(t9.Text.ToString.Split(CChar(":"))(0)) > objWorkingDayType.MaximumPercentagePerDay Then
                            strValidation = strValidation + Grd.Columns(13).HeaderText + " Maximum Percentage should be " + objWorkingDayType.MaximumPercentagePerDay.ToString + "\n"
                            result = False
                        End If
                    End If
                End If

                ' Day 10 percentage, column 14. All percentage lines come after the second
                ' separator, in row order and then day order.
                If t10.Text <> "" Then
                    If objWorkingDayType.MinimumPercentagePerDay <> 0 Then
                        If CInt(t10.Text.ToString) < objWorkingDayType.MinimumPercentagePerDay Then
                            strValidation = strValidation + Grd.Columns(14).HeaderText + " Minimum Percentage should be " + objWorkingDayType.MinimumPercentagePerDay.ToString + "\n"
                            result = False
                        End If
                    End If

                    If objWorkingDayType.MaximumPercentagePerDay <> 0 Then
                        If CInt(t10.Text.ToString.Split(CChar(":"))(0)) > objWorkingDayType.MaximumPercentagePerDay Then
                            strValidation = strValidation + Grd.Columns(14).HeaderText + " Maximum Percentage should be " + objWorkingDayType.MaximumPercentagePerDay.ToString + "\n"
                            result = False
                        End If
                    End If
                End If

                ' Day 11 percentage, column 15. The same per-day limits apply to every day; no day
                ' has its own percentage limit.
                If t11.Text <> "" Then
                    If objWorkingDayType.MinimumPercentagePerDay <> 0 Then
                        If CInt(t11.Text.ToString) < objWorkingDayType.MinimumPercentagePerDay Then
                            strValidation = strValidation + Grd.Columns(15).HeaderText + " Minimum Percentage should be " + objWorkingDayType.MinimumPercentagePerDay.ToString + "\n"
                            result = False
                        End If
                    End If

                    If objWorkingDayType.MaximumPercentagePerDay <> 0 Then
                        If CInt(t11.Text.ToString.Split(CChar(":"))(0)) > objWorkingDayType.MaximumPercentagePerDay Then
                            strValidation = strValidation + Grd.Columns(15).HeaderText + " Maximum Percentage should be " + objWorkingDayType.MaximumPercentagePerDay.ToString + "\n"
                            result = False
                        End If

                    End If
                End If

                ' Day 12 percentage, column 16. A failure here only clears result and adds a line;
                ' it does not stop the remaining days or rows.
                If t12.Text <> "" Then
                    If objWorkingDayType.MinimumPercentagePerDay <> 0 Then
                        If CInt(t12.Text.ToString) < objWorkingDayType.MinimumPercentagePerDay Then
                            strValidation = strValidation + Grd.Columns(16).HeaderText + " Minimum Percentage should be " + objWorkingDayType.MinimumPercentagePerDay.ToString + "\n"
                            result = False
                        End If
                    End If
                    If objWorkingDayType.MaximumPercentagePerDay <> 0 Then
                        If CInt(t12.Text.ToString.Split(CChar(":"))(0)) > objWorkingDayType.MaximumPercentagePerDay Then
                            strValidation = strValidation + Grd.Columns(16).HeaderText + " Maximum Percentage should be " + objWorkingDayType.MaximumPercentagePerDay.ToString + "\n"
                            result = False
                        End If
                    End If
                End If

                ' Day 13 percentage, column 17. Both limits are read again for each day, so they
                ' apply evenly across all fourteen columns.
                If t13.Text <> "" Then
                    If objWorkingDayType.MinimumPercentagePerDay <> 0 Then
                        If CInt(t13.Text.ToString) < objWorkingDayType.MinimumPercentagePerDay Then
                            strValidation = strValidation + Grd.Columns(17).HeaderText + " Minimum Percentage should be " + objWorkingDayType.MinimumPercentagePerDay.ToString + "\n"
                            result = False
                        End If
                    End If
                    If objWorkingDayType.MaximumPercentagePerDay <> 0 Then
                        If CInt(t13.Text.ToString.Split(CChar(":"))(0)) > objWorkingDayType.MaximumPercentagePerDay Then
                            strValidation = strValidation + Grd.Columns(17).HeaderText + " Maximum Percentage should be " + objWorkingDayType.MaximumPercentagePerDay.ToString + "\n"
                            result = False
                        End If
                    End If
                End If

                ' Day 14 percentage, column 18, the last test of the method. After it, the loop
                ' moves on to the next data row.
                If t14.Text <> "" Then
                    If objWorkingDayType.MinimumPercentagePerDay <> 0 Then
                        If CInt(t14.Text.ToString) < objWorkingDayType.MinimumPercentagePerDay Then
                            strValidation = strValidation + Grd.Columns(18).HeaderText + " Minimum Percentage should be " + objWorkingDayType.MinimumPercentagePerDay.ToString + "\n"
                            result = False
                        End If
                    End If
                    If objWorkingDayType.MaximumPercentagePerDay <> 0 Then
                        If CInt(t14.Text.ToString.Split(CChar(":"))(0)) > objWorkingDayType.MaximumPercentagePerDay Then
                            strValidation = strValidation + Grd.Columns(18).HeaderText + " Maximum Percentage should be " + objWorkingDayType.MaximumPercentagePerDay.ToString + "\n"
                            result = False
                        End If
                    End If
                End If


            Next
        End If
        ' The alert is registered only when something failed. The collected message, including any
        ' column header text, goes inside single quotes in the script. The blank lines between
        ' passes come from the two separator appends and appear even when a pass found nothing.
        If result = False Then
            ' With True as the last argument, RegisterClientScriptBlock wraps the code in script
            ' tags. The key "Hello" together with this page type identifies the block, so a second
            ' registration under the same key in one request is ignored.
            ScriptManager.RegisterClientScriptBlock(Me, Me.GetType(), "Hello", "alert('" + strValidation + "');", True)
        End If
        ' The caller learns the outcome only from this value; the message itself reaches the user
        ' through the browser.
        Return result

    End Function

    ''' <summary>
    ''' Tells whether an "hh:mm" string is above a limit given in hours. It compares whole minutes
    ''' so that fractional limits work: with a limit of 7.5 the cutoff is 450 minutes, so "07:30"
    ''' passes and "07:31", at 451, fails.
    ''' </summary>
    Private Function ExceedsHours(ByVal strText As String, ByVal dblMaxHours As Double) As Boolean
        ' Without a colon the array has one element, and the text is read as whole hours with no
        ' minutes.
        Dim strParts() As String = strText.Split(CChar(":"))
        Dim intMinutes As Integer = 0
        ' Val reads leading digits and returns 0 when there are none, so a minutes part of "__" or
        ' "" counts as zero instead of throwing.
        If strParts.Length > 1 Then intMinutes = CInt(Val(strParts(1)))
        ' CInt on the hour part is strict and throws on text such as "__". The comparison is a
        ' strict greater-than, so reaching the limit exactly is allowed: "08:00" against 8
        ' compares 480 with 480 and returns False.
        Return CInt(strParts(0)) * 60 + intMinutes > dblMaxHours * 60
    End Function

#End Region

End Class
