' Builds, for one grid row, a browser script that adds up the hh:mm values in that row's day boxes
' and writes the sum over all rows into the page's total box. Each call stores one function per
' row in a shared browser object, GrandTotalRows, keyed by the row's client id. Each call also
' declares a global GrandTotal function that calls every stored function. Only days flagged as
' working days on objWorkingDayType are read, and days 8 to 14 are read only when the period type
' id matches the fixed id checked below. The method is meant to run once per row, and
' txtTotalHours must be on the page, since the script looks it up by client id.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class Timesheet
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Wires the day boxes of Row to the shared total and registers that row's script. Row is only
    ''' read, never reassigned. Each FindControl result is cast and used at once, so the row must
    ''' contain every txtDayNHours control looked up here; a missing one gives Nothing and fails as
    ''' soon as its Attributes are touched.
    ''' </summary>
    Private Sub GrandTotal(ByRef Row As GridViewRow)
        Dim nDay As Integer
        ' strScript collects the whole script, including its own script tags, which is why it is
        ' registered with addScriptTags set to False at the end.
        Dim strScript As String = ""

        ' nDay is appended to every script variable name so each day's variables stay
        ' distinct. Days 1 to 7 are the first week and 8 to 14 the second.
        nDay = 0

        ' Boxes for days 1 to 7 are fetched for every period type. All seven are wired and
        ' disabled even when their day is not a working day, but only working days are read into
        ' the sum below.
        Dim txtDay1Hours As TextBox = CType(Row.FindControl("txtDay1Hours"), TextBox)
        ' The handler calls the page-wide GrandTotal, so a change in any row recomputes the total
        ' over every registered row, not just this one.
        txtDay1Hours.Attributes.Add("onchange", "GrandTotal();")
        txtDay1Hours.Enabled = False

        Dim txtDay2Hours As TextBox = CType(Row.FindControl("txtDay2Hours"), TextBox)
        txtDay2Hours.Attributes.Add("onchange", "GrandTotal();")
        txtDay2Hours.Enabled = False

        Dim txtDay3Hours As TextBox = CType(Row.FindControl("txtDay3Hours"), TextBox)
        txtDay3Hours.Attributes.Add("onchange", "GrandTotal();")
        txtDay3Hours.Enabled = False

        Dim txtDay4Hours As TextBox = CType(Row.FindControl("txtDay4Hours"), TextBox)
        txtDay4Hours.Attributes.Add("onchange", "GrandTotal();")
        txtDay4Hours.Enabled = False

        Dim txtDay5Hours As TextBox = CType(Row.FindControl("txtDay5Hours"), TextBox)
        txtDay5Hours.Attributes.Add("onchange", "GrandTotal();")
        txtDay5Hours.Enabled = False

        Dim txtDay6Hours As TextBox = CType(Row.FindControl("txtDay6Hours"), TextBox)
        txtDay6Hours.Attributes.Add("onchange", "GrandTotal();")
        txtDay6Hours.Enabled = False

        Dim txtDay7Hours As TextBox = CType(Row.FindControl("txtDay7Hours"), TextBox)
        txtDay7Hours.Attributes.Add("onchange", "GrandTotal();")
        txtDay7Hours.Enabled = False

        ' Each row produces its own complete script block; the shared state between blocks lives
        ' only in window.GrandTotalRows.
        strScript = "<script type = 'text/javascript'>"
        ' Reusing window.GrandTotalRows when it already exists keeps the functions stored by
        ' earlier rows' blocks. Starting from a fresh {} here would drop them, and GrandTotal
        ' would then count only the last row registered.
        strScript += " var GrandTotalRows = window.GrandTotalRows || {};"
        ' The row's function is keyed by Row.ClientID, so registering the same row again replaces
        ' its entry instead of counting it twice. The function returns the row's total in seconds.
        strScript += " GrandTotalRows['" & Row.ClientID & "'] = function () {"

        ' Both accumulators hold seconds. ntotalHour receives each hour part times 3600 and
        ' ntotalMin each minute part times 60; the two are simply added on return.
        strScript += " var ntotalHour = 0;"
        strScript += " var ntotalMin = 0;"
        strScript += " var objtxtTotal = document.getElementById('" & txtTotalHours.ClientID & "');"

        ' Monday's box is day 1. Each working-day block reads the box value as "hh:mm": characters
        ' 0 and 1 are the hours, 3 and 4 the minutes, and the separator at index 2 is skipped.
        If objWorkingDayType.WorkingDayMonday = True Then
            nDay = 1
            ' The lookup uses the day box's ClientID, which is unique per row, so each row's
            ' function reads only its own boxes.
            strScript += " var objTime" & nDay & " = document.getElementById('" & txtDay1Hours.ClientID & "');"
            strScript += " var strTime" & nDay & " = objTime" & nDay & ".value;"
            ' Example: a value of "07:30" gives "07" for the hours and "30" for the minutes.
            strScript += " var strTime" & nDay & "Hours = strTime" & nDay & ".substring(0, 2);"
            strScript += " var strTime" & nDay & "Mins = strTime" & nDay & ".substring(3, 5);"
            ' Continuing the example, "07" becomes 7 * 3600 = 25200 and "30" becomes 30 * 60 =
            ' 1800, so this day adds 27000 seconds.
            strScript += " var nTime" & nDay & "Hours = parseInt(strTime" & nDay & "Hours) * 60 * 60;"
            ' An empty or non-numeric part makes parseInt return NaN. It is replaced by 0 so that
            ' a blank day adds nothing instead of turning the whole sum into NaN.
            strScript += " if (isNaN(nTime" & nDay & "Hours)) { nTime" & nDay & "Hours = 0; }"
            strScript += " var nTime" & nDay & "Mins = parseInt(strTime" & nDay & "Mins) * 60;"
            strScript += " if (isNaN(nTime" & nDay & "Mins)) { nTime" & nDay & "Mins = 0; }"
            ' Adding into the shared accumulators rather than returning per day lets any subset of
            ' working days be summed without changing the final return.
            strScript += " ntotalHour = ntotalHour + nTime" & nDay & "Hours;"
            strScript += " ntotalMin = ntotalMin + nTime" & nDay & "Mins;"
        End If

        ' Tuesday to Sunday repeat Monday's steps with their own day number and box. Only the nDay
        ' suffix differs, so variable names never clash inside the one function.
        If objWorkingDayType.WorkingDayTuesday = True Then
            nDay = 2
            strScript += " var objTime" & nDay & " = document.getElementById('" & txtDay2Hours.ClientID & "');"
            strScript += " var strTime" & nDay & " = objTime" & nDay & ".value;"
            strScript += " var strTime" & nDay & "Hours = strTime" & nDay & ".substring(0, 2);"
            strScript += " var strTime" & nDay & "Mins = strTime" & nDay & ".substring(3, 5);"
            strScript += " var nTime" & nDay & "Hours = parseInt(strTime" & nDay & "Hours) * 60 * 60;"
            strScript += " if (isNaN(nTime" & nDay & "Hours)) { nTime" & nDay & "Hours = 0; }"
            strScript += " var nTime" & nDay & "Mins = parseInt(strTime" & nDay & "Mins) * 60;"
            strScript += " if (isNaN(nTime" & nDay & "Mins)) { nTime" & nDay & "Mins = 0; }"
            strScript += " ntotalHour = ntotalHour + nTime" & nDay & "Hours;"
            strScript += " ntotalMin = ntotalMin + nTime" & nDay & "Mins;"
        End If

        If objWorkingDayType.WorkingDayWednesday = True Then
            nDay = 3
            strScript += " var objTime" & nDay & " = document.getElementById('" & txtDay3Hours.ClientID & "');"
            strScript += " var strTime" & nDay & " = objTime" & nDay & ".value;"
            strScript += " var strTime" & nDay & "Hours = strTime" & nDay & ".substring(0, 2);"
            strScript += " var strTime" & nDay & "Mins = strTime" & nDay & ".substring(3, 5);"
            strScript += " var nTime" & nDay & "Hours = parseInt(strTime" & nDay & "Hours) * 60 * 60;"
            strScript += " if (isNaN(nTime" & nDay & "Hours)) { nTime" & nDay & "Hours = 0; }"
            strScript += " var nTime" & nDay & "Mins = parseInt(strTime" & nDay & "Mins) * 60;"
            strScript += " if (isNaN(nTime" & nDay & "Mins)) { nTime" & nDay & "Mins = 0; }"
            strScript += " ntotalHour = ntotalHour + nTime" & nDay & "Hours;"
            strScript += " ntotalMin = ntotalMin + nTime" & nDay & "Mins;"
        End If

        If objWorkingDayType.WorkingDayThursday = True Then
            nDay = 4
            strScript += " var objTime" & nDay & " = document.getElementById('" & txtDay4Hours.ClientID & "');"
            strScript += " var strTime" & nDay & " = objTime" & nDay & ".value;"
            strScript += " var strTime" & nDay & "Hours = strTime" & nDay & ".substring(0, 2);"
            strScript += " var strTime" & nDay & "Mins = strTime" & nDay & ".substring(3, 5);"
            strScript += " var nTime" & nDay & "Hours = parseInt(strTime" & nDay & "Hours) * 60 * 60;"
            strScript += " if (isNaN(nTime" & nDay & "Hours)) { nTime" & nDay & "Hours = 0; }"
            strScript += " var nTime" & nDay & "Mins = parseInt(strTime" & nDay & "Mins) * 60;"
            strScript += " if (isNaN(nTime" & nDay & "Mins)) { nTime" & nDay & "Mins = 0; }"
            strScript += " ntotalHour = ntotalHour + nTime" & nDay & "Hours;"
            strScript += " ntotalMin = ntotalMin + nTime" & nDay & "Mins;"
        End If

        If objWorkingDayType.WorkingDayFriday = True Then
            nDay = 5
            strScript += " var objTime" & nDay & " = document.getElementById('" & txtDay5Hours.ClientID & "');"
            strScript += " var strTime" & nDay & " = objTime" & nDay & ".value;"
            strScript += " var strTime" & nDay & "Hours = strTime" & nDay & ".substring(0, 2);"
            strScript += " var strTime" & nDay & "Mins = strTime" & nDay & ".substring(3, 5);"
            strScript += " var nTime" & nDay & "Hours = parseInt(strTime" & nDay & "Hours) * 60 * 60;"
            strScript += " if (isNaN(nTime" & nDay & "Hours)) { nTime" & nDay & "Hours = 0; }"
            strScript += " var nTime" & nDay & "Mins = parseInt(strTime" & nDay & "Mins) * 60;"
            strScript += " if (isNaN(nTime" & nDay & "Mins)) { nTime" & nDay & "Mins = 0; }"
            strScript += " ntotalHour = ntotalHour + nTime" & nDay & "Hours;"
            strScript += " ntotalMin = ntotalMin + nTime" & nDay & "Mins;"
        End If

        If objWorkingDayType.WorkingDaySaturday = True Then
            nDay = 6
            strScript += " var objTime" & nDay & " = document.getElementById('" & txtDay6Hours.ClientID & "');"
            strScript += " var strTime" & nDay & " = objTime" & nDay & ".value;"
            strScript += " var strTime" & nDay & "Hours = strTime" & nDay & ".substring(0, 2);"
            strScript += " var strTime" & nDay & "Mins = strTime" & nDay & ".substring(3, 5);"
            strScript += " var nTime" & nDay & "Hours = parseInt(strTime" & nDay & "Hours) * 60 * 60;"
            strScript += " if (isNaN(nTime" & nDay & "Hours)) { nTime" & nDay & "Hours = 0; }"
            strScript += " var nTime" & nDay & "Mins = parseInt(strTime" & nDay & "Mins) * 60;"
            strScript += " if (isNaN(nTime" & nDay & "Mins)) { nTime" & nDay & "Mins = 0; }"
            strScript += " ntotalHour = ntotalHour + nTime" & nDay & "Hours;"
            strScript += " ntotalMin = ntotalMin + nTime" & nDay & "Mins;"
        End If

        If objWorkingDayType.WorkingDaySunday = True Then
            nDay = 7
            strScript += " var objTime" & nDay & " = document.getElementById('" & txtDay7Hours.ClientID & "');"
            strScript += " var strTime" & nDay & " = objTime" & nDay & ".value;"
            strScript += " var strTime" & nDay & "Hours = strTime" & nDay & ".substring(0, 2);"
            strScript += " var strTime" & nDay & "Mins = strTime" & nDay & ".substring(3, 5);"
            strScript += " var nTime" & nDay & "Hours = parseInt(strTime" & nDay & "Hours) * 60 * 60;"
            strScript += " if (isNaN(nTime" & nDay & "Hours)) { nTime" & nDay & "Hours = 0; }"
            strScript += " var nTime" & nDay & "Mins = parseInt(strTime" & nDay & "Mins) * 60;"
            strScript += " if (isNaN(nTime" & nDay & "Mins)) { nTime" & nDay & "Mins = 0; }"
            strScript += " ntotalHour = ntotalHour + nTime" & nDay & "Hours;"
            strScript += " ntotalMin = ntotalMin + nTime" & nDay & "Mins;"
        End If

        ' Days 8 to 14 are included only when TimesheetPeriodTypeId, as a string, exactly equals
        ' this fixed id. For any other id the row's function covers days 1 to 7 only.
        If objWorkingDayType.TimesheetPeriodTypeId.ToString() = "2c175bd5-b6f2-4a28-b1f4-07fbf1c9c3bd" Then
            ' These boxes are fetched only inside this branch, so rows for other period types need
            ' not contain them. They are wired and disabled the same way as days 1 to 7.
            Dim txtDay8Hours As TextBox = CType(Row.FindControl("txtDay8Hours"), TextBox)
            txtDay8Hours.Attributes.Add("onchange", "GrandTotal();")
            txtDay8Hours.Enabled = False

            Dim txtDay9Hours As TextBox = CType(Row.FindControl("txtDay9Hours"), TextBox)
            txtDay9Hours.Attributes.Add("onchange", "GrandTotal();")
            txtDay9Hours.Enabled = False

            Dim txtDay10Hours As TextBox = CType(Row.FindControl("txtDay10Hours"), TextBox)
            txtDay10Hours.Attributes.Add("onchange", "GrandTotal();")
            txtDay10Hours.Enabled = False

            Dim txtDay11Hours As TextBox = CType(Row.FindControl("txtDay11Hours"), TextBox)
            txtDay11Hours.Attributes.Add("onchange", "GrandTotal();")
            txtDay11Hours.Enabled = False

            Dim txtDay12Hours As TextBox = CType(Row.FindControl("txtDay12Hours"), TextBox)
            txtDay12Hours.Attributes.Add("onchange", "GrandTotal();")
            txtDay12Hours.Enabled = False

            Dim txtDay13Hours As TextBox = CType(Row.FindControl("txtDay13Hours"), TextBox)
            txtDay13Hours.Attributes.Add("onchange", "GrandTotal();")
            txtDay13Hours.Enabled = False

            Dim txtDay14Hours As TextBox = CType(Row.FindControl("txtDay14Hours"), TextBox)
            txtDay14Hours.Attributes.Add("onchange", "GrandTotal();")
            txtDay14Hours.Enabled = False

            ' The second-week boxes follow the same working-day flags as the first week, with
            ' Monday mapping to day 8 and so on through Sunday to day 14.
            If objWorkingDayType.WorkingDayMonday = True Then
                nDay = 8
                strScript += " var objTime" & nDay & " = document.getElementById('" & txtDay8Hours.ClientID & "');"
                strScript += " var strTime" & nDay & " = objTime" & nDay & ".value;"
                strScript += " var strTime" & nDay & "Hours = strTime" & nDay & ".substring(0, 2);"
                strScript += " var strTime" & nDay & "Mins = strTime" & nDay & ".substring(3, 5);"
                strScript += " var nTime" & nDay & "Hours = parseInt(strTime" & nDay & "Hours) * 60 * 60;"
                strScript += " if (isNaN(nTime" & nDay & "Hours)) { nTime" & nDay & "Hours = 0; }"
                strScript += " var nTime" & nDay & "Mins = parseInt(strTime" & nDay & "Mins) * 60;"
                strScript += " if (isNaN(nTime" & nDay & "Mins)) { nTime" & nDay & "Mins = 0; }"
                strScript += " ntotalHour = ntotalHour + nTime" & nDay & "Hours;"
                strScript += " ntotalMin = ntotalMin + nTime" & nDay & "Mins;"
            End If

            If objWorkingDayType.WorkingDayTuesday = True Then
                nDay = 9
                strScript += " var objTime" & nDay & " = document.getElementById('" & txtDay9Hours.ClientID & "');"
                strScript += " var strTime" & nDay & " = objTime" & nDay & ".value;"
                strScript += " var strTime" & nDay & "Hours = strTime" & nDay & ".substring(0, 2);"
                strScript += " var strTime" & nDay & "Mins = strTime" & nDay & ".substring(3, 5);"
                strScript += " var nTime" & nDay & "Hours = parseInt(strTime" & nDay & "Hours) * 60 * 60;"
                strScript += " if (isNaN(nTime" & nDay & "Hours)) { nTime" & nDay & "Hours = 0; }"
                strScript += " var nTime" & nDay & "Mins = parseInt(strTime" & nDay & "Mins) * 60;"
                strScript += " if (isNaN(nTime" & nDay & "Mins)) { nTime" & nDay & "Mins = 0; }"
                strScript += " ntotalHour = ntotalHour + nTime" & nDay & "Hours;"
                strScript += " ntotalMin = ntotalMin + nTime" & nDay & "Mins;"
            End If

            If objWorkingDayType.WorkingDayWednesday = True Then
                nDay = 10
                strScript += " var objTime" & nDay & " = document.getElementById('" & txtDay10Hours.ClientID & "');"
                strScript += " var strTime" & nDay & " = objTime" & nDay & ".value;"
                strScript += " var strTime" & nDay & "Hours = strTime" & nDay & ".substring(0, 2);"
                strScript += " var strTime" & nDay & "Mins = strTime" & nDay & ".substring(3, 5);"
                strScript += " var nTime" & nDay & "Hours = parseInt(strTime" & nDay & "Hours) * 60 * 60;"
                strScript += " if (isNaN(nTime" & nDay & "Hours)) { nTime" & nDay & "Hours = 0; }"
                strScript += " var nTime" & nDay & "Mins = parseInt(strTime" & nDay & "Mins) * 60;"
                strScript += " if (isNaN(nTime" & nDay & "Mins)) { nTime" & nDay & "Mins = 0; }"
                strScript += " ntotalHour = ntotalHour + nTime" & nDay & "Hours;"
                strScript += " ntotalMin = ntotalMin + nTime" & nDay & "Mins;"
            End If

            If objWorkingDayType.WorkingDayThursday = True Then
                nDay = 11
                strScript += " var objTime" & nDay & " = document.getElementById('" & txtDay11Hours.ClientID & "');"
                strScript += " var strTime" & nDay & " = objTime" & nDay & ".value;"
                strScript += " var strTime" & nDay & "Hours = strTime" & nDay & ".substring(0, 2);"
                strScript += " var strTime" & nDay & "Mins = strTime" & nDay & ".substring(3, 5);"
                strScript += " var nTime" & nDay & "Hours = parseInt(strTime" & nDay & "Hours) * 60 * 60;"
                strScript += " if (isNaN(nTime" & nDay & "Hours)) { nTime" & nDay & "Hours = 0; }"
                strScript += " var nTime" & nDay & "Mins = parseInt(strTime" & nDay & "Mins) * 60;"
                strScript += " if (isNaN(nTime" & nDay & "Mins)) { nTime" & nDay & "Mins = 0; }"
                strScript += " ntotalHour = ntotalHour + nTime" & nDay & "Hours;"
                strScript += " ntotalMin = ntotalMin + nTime" & nDay & "Mins;"
            End If

            If objWorkingDayType.WorkingDayFriday = True Then
                nDay = 12
                strScript += " var objTime" & nDay & " = document.getElementById('" & txtDay12Hours.ClientID & "');"
                strScript += " var strTime" & nDay & " = objTime" & nDay & ".value;"
                strScript += " var strTime" & nDay & "Hours = strTime" & nDay & ".substring(0, 2);"
                strScript += " var strTime" & nDay & "Mins = strTime" & nDay & ".substring(3, 5);"
                strScript += " var nTime" & nDay & "Hours = parseInt(strTime" & nDay & "Hours) * 60 * 60;"
                strScript += " if (isNaN(nTime" & nDay & "Hours)) { nTime" & nDay & "Hours = 0; }"
                strScript += " var nTime" & nDay & "Mins = parseInt(strTime" & nDay & "Mins) * 60;"
                strScript += " if (isNaN(nTime" & nDay & "Mins)) { nTime" & nDay & "Mins = 0; }"
                strScript += " ntotalHour = ntotalHour + nTime" & nDay & "Hours;"
                strScript += " ntotalMin = ntotalMin + nTime" & nDay & "Mins;"
            End If

            If objWorkingDayType.WorkingDaySaturday = True Then
                nDay = 13
                strScript += " var objTime" & nDay & " = document.getElementById('" & txtDay13Hours.ClientID & "');"
                strScript += " var strTime" & nDay & " = objTime" & nDay & ".value;"
                strScript += " var strTime" & nDay & "Hours = strTime" & nDay & ".substring(0, 2);"
                strScript += " var strTime" & nDay & "Mins = strTime" & nDay & ".substring(3, 5);"
                strScript += " var nTime" & nDay & "Hours = parseInt(strTime" & nDay & "Hours) * 60 * 60;"
                strScript += " if (isNaN(nTime" & nDay & "Hours)) { nTime" & nDay & "Hours = 0; }"
                strScript += " var nTime" & nDay & "Mins = parseInt(strTime" & nDay & "Mins) * 60;"
                strScript += " if (isNaN(nTime" & nDay & "Mins)) { nTime" & nDay & "Mins = 0; }"
                strScript += " ntotalHour = ntotalHour + nTime" & nDay & "Hours;"
                strScript += " ntotalMin = ntotalMin + nTime" & nDay & "Mins;"
            End If

            If objWorkingDayType.WorkingDaySunday = True Then
                nDay = 14
                strScript += " var objTime" & nDay & " = document.getElementById('" & txtDay14Hours.ClientID & "');"
                strScript += " var strTime" & nDay & " = objTime" & nDay & ".value;"
                strScript += " var strTime" & nDay & "Hours = strTime" & nDay & ".substring(0, 2);"
                strScript += " var strTime" & nDay & "Mins = strTime" & nDay & ".substring(3, 5);"
                strScript += " var nTime" & nDay & "Hours = parseInt(strTime" & nDay & "Hours) * 60 * 60;"
                strScript += " if (isNaN(nTime" & nDay & "Hours)) { nTime" & nDay & "Hours = 0; }"
                strScript += " var nTime" & nDay & "Mins = parseInt(strTime" & nDay & "Mins) * 60;"
                strScript += " if (isNaN(nTime" & nDay & "Mins)) { nTime" & nDay & "Mins = 0; }"
                strScript += " ntotalHour = ntotalHour + nTime" & nDay & "Hours;"
                strScript += " ntotalMin = ntotalMin + nTime" & nDay & "Mins;"
            End If
        End If

        ' Closes the row's function. With no working days flagged, it returns 0 and the row adds
        ' nothing to the total.
        strScript += " return ntotalHour + ntotalMin; };"
        ' GrandTotal is declared again by every row's block. Every copy is identical, because
        ' txtTotalHours is a page control and not a per-row one, so whichever declaration the
        ' browser keeps gives the same result.
        strScript += " function GrandTotal() {"
        ' The total box is looked up again each time GrandTotal runs, by the same client id the
        ' row functions use.
        strScript += " var objtxtTotal = document.getElementById('" & txtTotalHours.ClientID & "');"
        strScript += " var msec = 0;"
        ' Sums the stored function of every row registered so far. The variable named msec holds
        ' seconds, not milliseconds.
        strScript += " for (var strRow in GrandTotalRows) { msec += GrandTotalRows[strRow](); }"
        ' Example: rows worth 27000 and 44100 seconds give 71100. Then hh = floor(71100 / 3600) =
        ' 19, which leaves 71100 - 68400 = 2700.
        strScript += " var hh = Math.floor(msec / 60 / 60);"
        strScript += " msec -= hh * 60 * 60;"
        ' Continuing the example, mm = floor(2700 / 60) = 45, which leaves 0. Every day adds whole
        ' minutes, so the leftover seconds are always 0 at this point.
        strScript += " var mm = Math.floor(msec  / 60);"
        strScript += " msec -= mm  * 60;"
        ' The box is written only when both parts are numbers; otherwise it keeps its previous
        ' text.
        strScript += " if (isNaN(hh) == false && isNaN(mm) == false) {"
        strScript += " var strhh = hh;"
        strScript += " var strmm = mm;"
        ' Values below 10 get a leading zero so the total uses the same two-digit hh:mm layout as
        ' the day boxes; the example gives "19:45". Hours of 100 or more are written with all
        ' their digits.
        strScript += " if (hh < 10) strhh = '0' + hh;"
        strScript += " if (mm < 10) strmm = '0' + mm;"
        ' The result replaces the box text on every run, so it always reflects the current sum of
        ' all registered rows rather than adding to an earlier value.
        strScript += " objtxtTotal.value = strhh + ':' + strmm;"
        strScript += " }"
        strScript += "} </script>"

        ' ScriptManager is used so the block is also sent on partial postbacks. Each row registers
        ' under its own key, so every row's hours are added into the one GrandTotal.
        ScriptManager.RegisterClientScriptBlock(Page, GetType(String), "GrandTotal" & Row.ClientID, strScript, False)
    End Sub

End Class
