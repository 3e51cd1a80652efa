' Partial page-class logic that inspects the timesheet grid before a save, reading each row's day
' text boxes by control ID through FindControl. Two overloads of SaveGridValidation report whether
' any hours were typed, either across the grid or in one row. An hours cell counts as empty only
' while its text is exactly the mask placeholder "__:__". SaveGridValues walks the rows and sums
' the fourteen percentage boxes. It flags missing project or task selections on rows that carry
' hours, showing per-row warning labels and returning False when any check fails.
Imports AjaxControlToolkit

Imports System.Web
Imports System.ServiceModel
Imports System.Web.Services
Imports System.Web.Script.Services

Imports System.Data.SqlClient
Imports TTS
Imports System.Web.UI
Imports System.Web.UI.WebControls


Partial Public Class Timesheet
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Returns True as soon as any hours cell in the scanned rows holds something other than
    ''' "__:__", and False when every one is still the placeholder.
    ''' </summary>
    Function SaveGridValidation() As Boolean
        ' The bound Rows.Count - 3 leaves out the last two grid rows, so with 6 rows only indexes
        ' 0 to 3 are read; with fewer than 3 rows the loop never runs and the result is False.
        For RowCount As Integer = 0 To Grd.Rows.Count - 3
            ' Every scanned row must contain all fourteen hours boxes, because a missing ID gives
            ' Nothing and reading its Text would throw NullReferenceException.
            Dim txtDay1Hours As TextBox = CType(Grd.Rows(RowCount).FindControl("txtDay1Hours"), TextBox)
            Dim txtDay2Hours As TextBox = CType(Grd.Rows(RowCount).FindControl("txtDay2Hours"), TextBox)
            Dim txtDay3Hours As TextBox = CType(Grd.Rows(RowCount).FindControl("txtDay3Hours"), TextBox)
            Dim txtDay4Hours As TextBox = CType(Grd.Rows(RowCount).FindControl("txtDay4Hours"), TextBox)
            Dim txtDay5Hours As TextBox = CType(Grd.Rows(RowCount).FindControl("txtDay5Hours"), TextBox)
            Dim txtDay6Hours As TextBox = CType(Grd.Rows(RowCount).FindControl("txtDay6Hours"), TextBox)
            Dim txtDay7Hours As TextBox = CType(Grd.Rows(RowCount).FindControl("txtDay7Hours"), TextBox)
            Dim txtDay8Hours As TextBox = CType(Grd.Rows(RowCount).FindControl("txtDay8Hours"), TextBox)
            Dim txtDay9Hours As TextBox = CType(Grd.Rows(RowCount).FindControl("txtDay9Hours"), TextBox)
            Dim txtDay10Hours As TextBox = CType(Grd.Rows(RowCount).FindControl("txtDay10Hours"), TextBox)
            Dim txtDay11Hours As TextBox = CType(Grd.Rows(RowCount).FindControl("txtDay11Hours"), TextBox)
            Dim txtDay12Hours As TextBox = CType(Grd.Rows(RowCount).FindControl("txtDay12Hours"), TextBox)
            Dim txtDay13Hours As TextBox = CType(Grd.Rows(RowCount).FindControl("txtDay13Hours"), TextBox)
            Dim txtDay14Hours As TextBox = CType(Grd.Rows(RowCount).FindControl("txtDay14Hours"), TextBox)
            ' Checks short-circuit in day order, so the first non-placeholder value ends the whole
            ' scan; an empty string also counts as entered here, since only the exact mask text is
            ' treated as blank.
            If txtDay1Hours.Text <> "__:__" Then Return True
            If txtDay2Hours.Text <> "__:__" Then Return True
            If txtDay3Hours.Text <> "__:__" Then Return True
            If txtDay4Hours.Text <> "__:__" Then Return True
            If txtDay5Hours.Text <> "__:__" Then Return True
            If txtDay6Hours.Text <> "__:__" Then Return True
            If txtDay7Hours.Text <> "__:__" Then Return True
            If txtDay8Hours.Text <> "__:__" Then Return True
            If txtDay9Hours.Text <> "__:__" Then Return True
            If txtDay10Hours.Text <> "__:__" Then Return True
            If txtDay11Hours.Text <> "__:__" Then Return True
            If txtDay12Hours.Text <> "__:__" Then Return True
            If txtDay13Hours.Text <> "__:__" Then Return True
            If txtDay14Hours.Text <> "__:__" Then Return True
        Next
        ' Reached only when every checked cell in every scanned row equals "__:__".
        Return False
    End Function

    ''' <summary>
    ''' Same test as the parameterless overload, but for the single row index given; an index
    ''' outside Rows throws instead of returning False.
    ''' </summary>
    Function SaveGridValidation(ByVal row As Integer) As Boolean
        Dim txtDay1Hours As TextBox = CType(Grd.Rows(row).FindControl("txtDay1Hours"), TextBox)
        Dim txtDay2Hours As TextBox = CType(Grd.Rows(row).FindControl("txtDay2Hours"), TextBox)
        Dim txtDay3Hours As TextBox = CType(Grd.Rows(row).FindControl("txtDay3Hours"), TextBox)
        Dim txtDay4Hours As TextBox = CType(Grd.Rows(row).FindControl("txtDay4Hours"), TextBox)
        Dim txtDay5Hours As TextBox = CType(Grd.Rows(row).FindControl("txtDay5Hours"), TextBox)
        Dim txtDay6Hours As TextBox = CType(Grd.Rows(row).FindControl("txtDay6Hours"), TextBox)
        Dim txtDay7Hours As TextBox = CType(Grd.Rows(row).FindControl("txtDay7Hours"), TextBox)
        Dim txtDay8Hours As TextBox = CType(Grd.Rows(row).FindControl("txtDay8Hours"), TextBox)
        Dim txtDay9Hours As TextBox = CType(Grd.Rows(row).FindControl("txtDay9Hours"), TextBox)
        Dim txtDay10Hours As TextBox = CType(Grd.Rows(row).FindControl("txtDay10Hours"), TextBox)
        Dim txtDay11Hours As TextBox = CType(Grd.Rows(row).FindControl("txtDay11Hours"), TextBox)
        Dim txtDay12Hours As TextBox = CType(Grd.Rows(row).FindControl("txtDay12Hours"), TextBox)
        Dim txtDay13Hours As TextBox = CType(Grd.Rows(row).FindControl("txtDay13Hours"), TextBox)
        Dim txtDay14Hours As TextBox = CType(Grd.Rows(row).FindControl("txtDay14Hours"), TextBox)
        ' All fourteen day boxes are tested regardless of the period length used in
        ' SaveGridValues.
        If txtDay1Hours.Text <> "__:__" Then Return True
        If txtDay2Hours.Text <> "__:__" Then Return True
        If txtDay3Hours.Text <> "__:__" Then Return True
        If txtDay4Hours.Text <> "__:__" Then Return True
        If txtDay5Hours.Text <> "__:__" Then Return True
        If txtDay6Hours.Text <> "__:__" Then Return True
        If txtDay7Hours.Text <> "__:__" Then Return True
        If txtDay8Hours.Text <> "__:__" Then Return True
        If txtDay9Hours.Text <> "__:__" Then Return True
        If txtDay10Hours.Text <> "__:__" Then Return True
        If txtDay11Hours.Text <> "__:__" Then Return True
        If txtDay12Hours.Text <> "__:__" Then Return True
        If txtDay13Hours.Text <> "__:__" Then Return True
        If txtDay14Hours.Text <> "__:__" Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Validates every row except the last three and returns False if any row fails a check. It
    ''' does not stop at the first failure, so every failing row gets its warning label made visible
    ''' in one pass.
    ''' </summary>
    Function SaveGridValues() As Boolean
        ' Starts True and is only ever set to False, so a single failing row decides the result.
        Dim boolReturn As Boolean = True
        ' With 7 rows, indexes 0 to 3 are checked; this loop skips one more trailing row than
        ' SaveGridValidation does.
        For RowCount As Integer = 0 To Grd.Rows.Count - 4
            ' Reset for each row, so percentages are totalled per row and never across rows.
            Dim nTotalPercent As Integer = 0
            Dim txtDay1Per As TextBox = CType(Grd.Rows(RowCount).FindControl("txtDay1Per"), TextBox)
            Dim txtDay2Per As TextBox = CType(Grd.Rows(RowCount).FindControl("txtDay2Per"), TextBox)
            Dim txtDay3Per As TextBox = CType(Grd.Rows(RowCount).FindControl("txtDay3Per"), TextBox)
            Dim txtDay4Per As TextBox = CType(Grd.Rows(RowCount).FindControl("txtDay4Per"), TextBox)
            Dim txtDay5Per As TextBox = CType(Grd.Rows(RowCount).FindControl("txtDay5Per"), TextBox)
            Dim txtDay6Per As TextBox = CType(Grd.Rows(RowCount).FindControl("txtDay6Per"), TextBox)
            Dim txtDay7Per As TextBox = CType(Grd.Rows(RowCount).FindControl("txtDay7Per"), TextBox)

            Dim txtDay8Per As TextBox = CType(Grd.Rows(RowCount).FindControl("txtDay8Per"), TextBox)
            Dim txtDay9Per As TextBox = CType(Grd.Rows(RowCount).FindControl("txtDay9Per"), TextBox)
            Dim txtDay10Per As TextBox = CType(Grd.Rows(RowCount).FindControl("txtDay10Per"), TextBox)
            Dim txtDay11Per As TextBox = CType(Grd.Rows(RowCount).FindControl("txtDay11Per"), TextBox)
            Dim txtDay12Per As TextBox = CType(Grd.Rows(RowCount).FindControl("txtDay12Per"), TextBox)
            Dim txtDay13Per As TextBox = CType(Grd.Rows(RowCount).FindControl("txtDay13Per"), TextBox)
            Dim txtDay14Per As TextBox = CType(Grd.Rows(RowCount).FindControl("txtDay14Per"), TextBox)

            ' In VB, comparing a string with Nothing treats Nothing as "", so blank boxes are
            ' skipped. Non-blank text goes through CInt, which throws InvalidCastException on
            ' non-numeric input and rounds decimals, so "12.5" adds 12.
            If txtDay1Per.Text <> Nothing Then
                nTotalPercent = nTotalPercent + CInt(txtDay1Per.Text)
            End If
            If txtDay2Per.Text <> Nothing Then
                nTotalPercent = nTotalPercent + CInt(txtDay2Per.Text)
            End If
            If txtDay3Per.Text <> Nothing Then
                nTotalPercent = nTotalPercent + CInt(txtDay3Per.Text)
            End If
            If txtDay4Per.Text <> Nothing Then
                nTotalPercent = nTotalPercent + CInt(txtDay4Per.Text)
            End If
            If txtDay5Per.Text <> Nothing Then
                nTotalPercent = nTotalPercent + CInt(txtDay5Per.Text)
            End If
            If txtDay6Per.Text <> Nothing Then
                nTotalPercent = nTotalPercent + CInt(txtDay6Per.Text)
            End If
            If txtDay7Per.Text <> Nothing Then
                nTotalPercent = nTotalPercent + CInt(txtDay7Per.Text)
            End If


            If txtDay8Per.Text <> Nothing Then
                nTotalPercent = nTotalPercent + CInt(txtDay8Per.Text)
            End If

            If txtDay9Per.Text <> Nothing Then
                nTotalPercent = nTotalPercent + CInt(txtDay9Per.Text)
            End If
            If txtDay10Per.Text <> Nothing Then
                nTotalPercent = nTotalPercent + CInt(txtDay10Per.Text)
            End If
            If txtDay11Per.Text <> Nothing Then
                nTotalPercent = nTotalPercent + CInt(txtDay11Per.Text)
            End If
            If txtDay12Per.Text <> Nothing Then
                nTotalPercent = nTotalPercent + CInt(txtDay12Per.Text)
            End If
            If txtDay13Per.Text <> Nothing Then
                nTotalPercent = nTotalPercent + CInt(txtDay13Per.Text)
            End If
            If txtDay14Per.Text <> Nothing Then
                nTotalPercent = nTotalPercent + CInt(txtDay14Per.Text)
            End If


            ' A row total of exactly 100 passes, while 60 + 41 = 101 shows lblWarning and fails
            ' the save. Lower totals, including zero, are allowed.
            If nTotalPercent > 100 Then
                Dim lbl1 As Label = CType(Grd.Rows(RowCount).FindControl("lblWarning"), Label)
                lbl1.Visible = True
                boolReturn = False
            End If

            ' Number of day columns inspected by the project and task checks below; all fourteen
            ' percentage boxes are summed regardless.
            Dim DateCounter As Integer = 7
            ' Only this period type ID widens the check to days 1 to 14; any other value keeps
            ' days 1 to 7.
            If objWorkingDayType.TimesheetPeriodTypeId.ToString() = "2c175bd5-b6f2-4a28-b1f4-07fbf1c9c3bd" Then
                DateCounter = 14
            End If

            'project validation
            If CType(Grd.Rows(RowCount).FindControl("ddProject"), DropDownList) IsNot Nothing Then
                ' Stays True only if every inspected day still shows "__:__". This check runs only
                ' when the row contains a ddProject control.
                Dim bNoHoursEntered As Boolean = True
                ' The box ID is built from the counter, so DateCount 3 looks up "txtDay3Hours".
                For DateCount As Integer = 1 To DateCounter
                    Dim txtHours As TextBox = CType(Grd.Rows(RowCount).FindControl("txtDay" & DateCount.ToString() & "Hours"), TextBox)
                    If txtHours.Text <> "__:__" Then
                        bNoHoursEntered = False
                    End If

                Next

                ' A row with no hours entered is never forced to have a project.
                If Not bNoHoursEntered Then
                    Dim project As DropDownList
                    project = CType(Grd.Rows(RowCount).FindControl("ddProject"), DropDownList)
                    ' SelectedIndex -1 means nothing is selected. A list whose first item is
                    ' selected by default reports 0 and passes.
                    If project.SelectedIndex = -1 Then
                        Dim lbl1 As Label = CType(Grd.Rows(RowCount).FindControl("labddProject"), Label)
                        lbl1.Visible = True
                        boolReturn = False
                    End If
                End If
            End If


            'task validation
            If CType(Grd.Rows(RowCount).FindControl("ddTask"), DropDownList) IsNot Nothing Then
                ' Same hours scan as the project check, repeated so the task check stands alone
                ' when a row has ddTask but no ddProject.
                Dim bNoHoursEntered As Boolean = True
                For DateCount As Integer = 1 To DateCounter
                    Dim txtHours As TextBox = CType(Grd.Rows(RowCount).FindControl("txtDay" & DateCount.ToString() & "Hours"), TextBox)
                    If txtHours.Text <> "__:__" Then
                        bNoHoursEntered = False
                    End If

                Next

                ' Rows without hours skip the task requirement, matching the project rule above.
                If Not bNoHoursEntered Then
                    Dim task As DropDownList
                    task = CType(Grd.Rows(RowCount).FindControl("ddTask"), DropDownList)
                    ' Shows labddTask on rows that have hours but no selected task; the row's
                    ' other labels are left as they are.
                    If task.SelectedIndex = -1 Then
                        Dim lbl1 As Label = CType(Grd.Rows(RowCount).FindControl("labddTask"), Label)
                        lbl1.Visible = True
                        boolReturn = False
                    End If
                End If
            End If

        Next
        ' False if any row had a percentage total over 100, or hours without a selected project or
        ' task.
        Return boolReturn
    End Function
End Class
