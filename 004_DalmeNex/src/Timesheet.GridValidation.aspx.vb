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
    ''' Returns True as soon as any checked row has any of its fourteen hours cells holding text
    ''' other than "__:__". An empty string also counts as entered. With fewer than three rows the
    ''' loop does not run and the result is False.
    ''' </summary>
    Function SaveGridValidation() As Boolean
        Dim boolVal As Boolean = False
        ' The upper bound is Count - 3, so the last two rows are never checked. Every other row
        ' must contain all fourteen hours text boxes, or the .Text reads below throw.
        For RowCount As Integer = 0 To Grd.Rows.Count - 3
            Dim DateCount As Integer = 0
            Dim txtBox8 As TextBox = CType(Grd.Rows(RowCount).FindControl("txtDay1Hours"), TextBox)
            Dim txtBox9 As TextBox = CType(Grd.Rows(RowCount).FindControl("txtDay2Hours"), TextBox)
            Dim txtBox10 As TextBox = CType(Grd.Rows(RowCount).FindControl("txtDay3Hours"), TextBox)
            Dim txtBox11 As TextBox = CType(Grd.Rows(RowCount).FindControl("txtDay4Hours"), TextBox)
            Dim txtBox12 As TextBox = CType(Grd.Rows(RowCount).FindControl("txtDay5Hours"), TextBox)
            Dim txtBox13 As TextBox = CType(Grd.Rows(RowCount).FindControl("txtDay6Hours"), TextBox)
            Dim txtBox14 As TextBox = CType(Grd.Rows(RowCount).FindControl("txtDay7Hours"), TextBox)
            Dim txtBox1 As TextBox = CType(Grd.Rows(RowCount).FindControl("txtDay8Hours"), TextBox)
            Dim txtBox2 As TextBox = CType(Grd.Rows(RowCount).FindControl("txtDay9Hours"), TextBox)
            Dim txtBox3 As TextBox = CType(Grd.Rows(RowCount).FindControl("txtDay10Hours"), TextBox)
            Dim txtBox4 As TextBox = CType(Grd.Rows(RowCount).FindControl("txtDay11Hours"), TextBox)
            Dim txtBox5 As TextBox = CType(Grd.Rows(RowCount).FindControl("txtDay12Hours"), TextBox)
            Dim txtBox6 As TextBox = CType(Grd.Rows(RowCount).FindControl("txtDay13Hours"), TextBox)
            Dim txtBox7 As TextBox = CType(Grd.Rows(RowCount).FindControl("txtDay14Hours"), TextBox)
            If txtBox8.Text <> "__:__" Then boolVal = True : Return boolVal
            If txtBox9.Text <> "__:__" Then boolVal = True : Return boolVal
            If txtBox10.Text <> "__:__" Then boolVal = True : Return boolVal
            If txtBox11.Text <> "__:__" Then boolVal = True : Return boolVal
            If txtBox12.Text <> "__:__" Then boolVal = True : Return boolVal
            If txtBox13.Text <> "__:__" Then boolVal = True : Return boolVal
            If txtBox14.Text <> "__:__" Then boolVal = True : Return boolVal
            If txtBox1.Text <> "__:__" Then boolVal = True : Return boolVal
            If txtBox2.Text <> "__:__" Then boolVal = True : Return boolVal
            If txtBox3.Text <> "__:__" Then boolVal = True : Return boolVal
            If txtBox4.Text <> "__:__" Then boolVal = True : Return boolVal
            If txtBox5.Text <> "__:__" Then boolVal = True : Return boolVal
            If txtBox6.Text <> "__:__" Then boolVal = True : Return boolVal
            If txtBox7.Text <> "__:__" Then boolVal = True : Return boolVal
        Next
        Return boolVal
    End Function

    ''' <summary>
    ''' Same test for a single row. The row must be a valid index into Grd.Rows, and all fourteen
    ''' hours boxes must exist in it, including days 8 to 14.
    ''' </summary>
    Function SaveGridValidation(ByVal row As Integer) As Boolean
        Dim DateCount As Integer
        Dim boolVal As Boolean = False
        DateCount = 0
        Dim txtBox8 As TextBox = CType(Grd.Rows(row).FindControl("txtDay1Hours"), TextBox)
        Dim txtBox9 As TextBox = CType(Grd.Rows(row).FindControl("txtDay2Hours"), TextBox)
        Dim txtBox10 As TextBox = CType(Grd.Rows(row).FindControl("txtDay3Hours"), TextBox)
        Dim txtBox11 As TextBox = CType(Grd.Rows(row).FindControl("txtDay4Hours"), TextBox)
        Dim txtBox12 As TextBox = CType(Grd.Rows(row).FindControl("txtDay5Hours"), TextBox)
        Dim txtBox13 As TextBox = CType(Grd.Rows(row).FindControl("txtDay6Hours"), TextBox)
        Dim txtBox14 As TextBox = CType(Grd.Rows(row).FindControl("txtDay7Hours"), TextBox)
        Dim txtBox1 As TextBox = CType(Grd.Rows(row).FindControl("txtDay8Hours"), TextBox)
        Dim txtBox2 As TextBox = CType(Grd.Rows(row).FindControl("txtDay9Hours"), TextBox)
        Dim txtBox3 As TextBox = CType(Grd.Rows(row).FindControl("txtDay10Hours"), TextBox)
        Dim txtBox4 As TextBox = CType(Grd.Rows(row).FindControl("txtDay11Hours"), TextBox)
        Dim txtBox5 As TextBox = CType(Grd.Rows(row).FindControl("txtDay12Hours"), TextBox)
        Dim txtBox6 As TextBox = CType(Grd.Rows(row).FindControl("txtDay13Hours"), TextBox)
        Dim txtBox7 As TextBox = CType(Grd.Rows(row).FindControl("txtDay14Hours"), TextBox)
        If txtBox8.Text <> "__:__" Then boolVal = True : Return boolVal
        If txtBox9.Text <> "__:__" Then boolVal = True : Return boolVal
        If txtBox10.Text <> "__:__" Then boolVal = True : Return boolVal
        If txtBox11.Text <> "__:__" Then boolVal = True : Return boolVal
        If txtBox12.Text <> "__:__" Then boolVal = True : Return boolVal
        If txtBox13.Text <> "__:__" Then boolVal = True : Return boolVal
        If txtBox14.Text <> "__:__" Then boolVal = True : Return boolVal
        If txtBox1.Text <> "__:__" Then boolVal = True : Return boolVal
        If txtBox2.Text <> "__:__" Then boolVal = True : Return boolVal
        If txtBox3.Text <> "__:__" Then boolVal = True : Return boolVal
        If txtBox4.Text <> "__:__" Then boolVal = True : Return boolVal
        If txtBox5.Text <> "__:__" Then boolVal = True : Return boolVal
        If txtBox6.Text <> "__:__" Then boolVal = True : Return boolVal
        If txtBox7.Text <> "__:__" Then boolVal = True : Return boolVal
        Return boolVal
    End Function

    ''' <summary>
    ''' Returns False if any checked row fails a rule. Each failing row gets its own warning label
    ''' shown. The loop keeps going after a failure, so every failing row is marked in one pass.
    ''' </summary>
    Function SaveGridValues() As Boolean
        Dim boolReturn As Boolean = True
        ' The bound here is Count - 4, so the last three rows are skipped. That is one row more
        ' than in SaveGridValidation.
        For RowCount As Integer = 0 To Grd.Rows.Count - 4
            Dim vatPercent1 As Integer = 0
            Dim txtBox7 As TextBox = CType(Grd.Rows(RowCount).FindControl("txtDay1Per"), TextBox)
            Dim txtBox8 As TextBox = CType(Grd.Rows(RowCount).FindControl("txtDay2Per"), TextBox)
            Dim txtBox9 As TextBox = CType(Grd.Rows(RowCount).FindControl("txtDay3Per"), TextBox)
            Dim txtBox10 As TextBox = CType(Grd.Rows(RowCount).FindControl("txtDay4Per"), TextBox)
            Dim txtBox11 As TextBox = CType(Grd.Rows(RowCount).FindControl("txtDay5Per"), TextBox)
            Dim txtBox12 As TextBox = CType(Grd.Rows(RowCount).FindControl("txtDay6Per"), TextBox)
            Dim txtBox13 As TextBox = CType(Grd.Rows(RowCount).FindControl("txtDay7Per"), TextBox)

            Dim txtBox As TextBox = CType(Grd.Rows(RowCount).FindControl("txtDay8Per"), TextBox)
            Dim txtBox1 As TextBox = CType(Grd.Rows(RowCount).FindControl("txtDay9Per"), TextBox)
            Dim txtBox2 As TextBox = CType(Grd.Rows(RowCount).FindControl("txtDay10Per"), TextBox)
            Dim txtBox3 As TextBox = CType(Grd.Rows(RowCount).FindControl("txtDay11Per"), TextBox)
            Dim txtBox4 As TextBox = CType(Grd.Rows(RowCount).FindControl("txtDay12Per"), TextBox)
            Dim txtBox5 As TextBox = CType(Grd.Rows(RowCount).FindControl("txtDay13Per"), TextBox)
            Dim txtBox6 As TextBox = CType(Grd.Rows(RowCount).FindControl("txtDay14Per"), TextBox)

            ' Comparing a string with Nothing treats Nothing as "", so empty cells are skipped.
            ' Non-empty text that CInt cannot convert throws InvalidCastException. Decimal text is
            ' rounded to an Integer first.
            If txtBox7.Text <> Nothing Then
                vatPercent1 = vatPercent1 + CInt(txtBox7.Text.ToString())
            End If
            If txtBox8.Text <> Nothing Then
                vatPercent1 = vatPercent1 + CInt(txtBox8.Text.ToString())
            End If
            If txtBox9.Text <> Nothing Then
                vatPercent1 = vatPercent1 + CInt(txtBox9.Text.ToString())
            End If
            If txtBox10.Text <> Nothing Then
                vatPercent1 = vatPercent1 + CInt(txtBox10.Text.ToString())
            End If
            If txtBox11.Text <> Nothing Then
                vatPercent1 = vatPercent1 + CInt(txtBox11.Text.ToString())
            End If
            If txtBox12.Text <> Nothing Then
                vatPercent1 = vatPercent1 + CInt(txtBox12.Text.ToString())
            End If
            If txtBox13.Text <> Nothing Then
                vatPercent1 = vatPercent1 + CInt(txtBox13.Text.ToString())
            End If


            If txtBox.Text <> Nothing Then
                vatPercent1 = vatPercent1 + CInt(txtBox.Text.ToString())
            End If

            If txtBox1.Text <> Nothing Then
                vatPercent1 = vatPercent1 + CInt(txtBox1.Text.ToString())
            End If
            If txtBox2.Text <> Nothing Then
                vatPercent1 = vatPercent1 + CInt(txtBox2.Text.ToString())
            End If
            If txtBox3.Text <> Nothing Then
                vatPercent1 = vatPercent1 + CInt(txtBox3.Text.ToString())
            End If
            If txtBox4.Text <> Nothing Then
                vatPercent1 = vatPercent1 + CInt(txtBox4.Text.ToString())
            End If
            If txtBox5.Text <> Nothing Then
                vatPercent1 = vatPercent1 + CInt(txtBox5.Text.ToString())
            End If
            If txtBox6.Text <> Nothing Then
                vatPercent1 = vatPercent1 + CInt(txtBox6.Text.ToString())
            End If


            ' The sum covers all fourteen percent cells, whatever the period. For example, 50 + 30
            ' + 25 = 105 shows lblWarning, while exactly 100 passes.
            If vatPercent1 > 100 Then
                Dim lbl1 As Label = CType(Grd.Rows(RowCount).FindControl("lblWarning"), Label)
                lbl1.Visible = True
                boolReturn = False
            End If

            ' Only this period type id widens the hours check to days 1 to 14. Any other id checks
            ' days 1 to 7.
            Dim DateCounter As Integer = 7
            If objWorkingDayType.TimesheetPeriodTypeId.ToString() = "2c175bd5-b6f2-4a28-b1f4-07fbf1c9c3bd" Then
                DateCounter = 14
            End If

            'project validation
            If CType(Grd.Rows(RowCount).FindControl("ddProject"), DropDownList) IsNot Nothing Then
                Dim projectHours As Boolean = True
                ' The flag ends False if any day in range holds text other than "__:__". The loop
                ' does not stop early, so the final value is the same whichever day is entered.
                For DateCount As Integer = 1 To DateCounter
                    Dim txtHours As TextBox = CType(Grd.Rows(RowCount).FindControl("txtDay" & DateCount.ToString() & "Hours"), TextBox)
                    If txtHours.Text.ToString() <> "__:__" Then
                        projectHours = False
                    End If

                Next

                If Not projectHours Then
                    Dim project As DropDownList
                    project = CType(Grd.Rows(RowCount).FindControl("ddProject"), DropDownList)
                    ' Only SelectedIndex -1 is treated as no project chosen.
                    If project.SelectedIndex = -1 Then
                        Dim lbl1 As Label = CType(Grd.Rows(RowCount).FindControl("labddProject"), Label)
                        lbl1.Visible = True
                        boolReturn = False
                    End If
                End If
            End If


            'task validation
            If CType(Grd.Rows(RowCount).FindControl("ddTask"), DropDownList) IsNot Nothing Then
                Dim taskHours As Boolean = True
                For DateCount As Integer = 1 To DateCounter
                    Dim txtHours As TextBox = CType(Grd.Rows(RowCount).FindControl("txtDay" & DateCount.ToString() & "Hours"), TextBox)
                    If txtHours.Text.ToString() <> "__:__" Then
                        taskHours = False
                    End If

                Next

                If Not taskHours Then
                    Dim task As DropDownList
                    task = CType(Grd.Rows(RowCount).FindControl("ddTask"), DropDownList)
                    ' Only SelectedIndex -1 is treated as no task chosen.
                    If task.SelectedIndex = -1 Then
                        Dim lbl1 As Label = CType(Grd.Rows(RowCount).FindControl("labddTask"), Label)
                        lbl1.Visible = True
                        boolReturn = False
                    End If
                End If
            End If

        Next
        Return boolReturn
    End Function
End Class
