' Turns the timesheet grid's last three rows into Time Off and Total rows, and wires browser
' onchange handlers that recompute row hours and daily totals.
Imports TTS
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.Drawing
Imports System.Web.UI.HtmlControls
Imports DalmeNex.Utils
Imports DalmeNex.StringConstants
Imports System.Net.Mail
Imports System.Math
Imports PdfSharp
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf

Partial Public Class Timesheet
    Inherits System.Web.UI.Page

#Region "Private Function"


#Region "TimeSheet Grid"

    Private Sub UpdateDescription()
        For i As Integer = 0 To Grd.Rows.Count - 1
            ' The two rows before last become Time Off rows: cell 2 spans FixColumnSpan() and
            ' cells 3 and 4 are hidden. With under three rows, negative targets never match.
            If (i = Grd.Rows.Count - 3 Or i = Grd.Rows.Count - 2) Then
                Grd.Rows(i).Cells(1).Text = "<B> Time Off </B>"
                Grd.Rows(i).Cells(2).ColumnSpan = FixColumnSpan()
                Grd.Rows(i).Cells(3).Visible = False
                Grd.Rows(i).Cells(4).Visible = False
            End If
            If (i = Grd.Rows.Count - 1) Then
                ' With the client column shown, the label starts at cell 0 and absorbs cell 1;
                ' otherwise cell 1 holds it, spanning one fewer.
                If objTimesheetSetup.ShowClientinTimesheet = True Then
                    Grd.Rows(i).Cells(0).Text = "<B> Total </B>"
                    Grd.Rows(i).Cells(0).ColumnSpan = FixColumnSpanForLastRow()
                    Grd.Rows(i).Cells(1).Visible = False
                Else
                    Grd.Rows(i).Cells(1).Text = "<B> Total </B>"
                    Grd.Rows(i).Cells(1).ColumnSpan = FixColumnSpanForLastRow() - 1
                End If
                Grd.Rows(i).Cells(2).Visible = False
                Grd.Rows(i).Cells(3).Visible = False
                Grd.Rows(i).Cells(4).Visible = False
            End If
        Next
    End Sub
#End Region


#End Region

#Region "Javascript Function"

    Private Sub SetJavaScritpCal(ByRef txtTimeIn As TextBox, ByRef txtTimeOut As TextBox, ByRef txtTimeHour As TextBox, ByVal nDay As Integer)

        ' Editing time in or out calls AdditionCol with all three client IDs, recomputing the
        ' hours box.
        txtTimeIn.Attributes.Add("onchange", "AdditionCol('" & txtTimeIn.ClientID & "', '" & txtTimeOut.ClientID & "', '" & txtTimeHour.ClientID & "');")
        txtTimeOut.Attributes.Add("onchange", "AdditionCol('" & txtTimeIn.ClientID & "', '" & txtTimeOut.ClientID & "', '" & txtTimeHour.ClientID & "');")
        ' nDay picks the day's function: nDay 3 gives TotalTimeDay3();.
        txtTimeHour.Attributes.Add("onchange", "TotalTimeDay" & nDay & "();")
    End Sub

#End Region

End Class
