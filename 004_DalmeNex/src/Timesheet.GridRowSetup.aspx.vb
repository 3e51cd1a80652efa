' Sets up the timesheet grid once its rows exist. A single routine walks every row of Grd in order
' and does three things. It gives the row's dropdowns and fourteen day columns one running tab
' order. It collects the client ID of each day's Hours box into a list per day. It passes each
' day's In, Out and Hours boxes to SetJavaScritpCal. Row roles come only from position: the last
' row is the total row and the two rows before it are time-off rows, whose extra inputs,
' validators and links are hidden or disabled and whose cells are merged. After the loop the
' per-day ID lists go to AddTotalCalcuation: days 1 to 7 every time, and days 8 to 14 only for one
' period type.
Imports System.Security.Cryptography
Imports Microsoft.Reporting.WebForms
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data.SqlClient
Imports TTS
Imports TTS.WSTimesheet
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Web.UI.HtmlControls
Imports System.Web
Imports MigraDocCore.Rendering

Partial Public Class Timesheet
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Must run after Grd has rows, since it reads Grd.Rows and finds each control by ID inside
    ''' each row. On an empty grid the loop does nothing, and each AddTotalCalcuation call receives
    ''' an empty list. Apart from ddClient and ddProject in the tab-order part, the lookups are used
    ''' without a Nothing check, so the day boxes, validators, extenders, links and remaining
    ''' dropdowns are expected in every row's template.
    ''' </summary>
    Private Sub AddDescription()
        ' One list per day column. Each pass of the loop adds that row's Hours box client ID to
        ' the list for each day. After the loop every list therefore holds Grd.Rows.Count entries
        ' in row order, including the time-off rows and the total row, and the total row's box is
        ' the last entry.
        Dim lstHoursDay1 As New ArrayList
        Dim lstHoursDay2 As New ArrayList
        Dim lstHoursDay3 As New ArrayList
        Dim lstHoursDay4 As New ArrayList
        Dim lstHoursDay5 As New ArrayList
        Dim lstHoursDay6 As New ArrayList
        Dim lstHoursDay7 As New ArrayList

        ' The lists for days 8 to 14 are filled on every pass just like the first seven, whatever
        ' the period type. They only reach AddTotalCalcuation when the period check after the loop
        ' matches.
        Dim lstHoursDay8 As New ArrayList
        Dim lstHoursDay9 As New ArrayList
        Dim lstHoursDay10 As New ArrayList
        Dim lstHoursDay11 As New ArrayList
        Dim lstHoursDay12 As New ArrayList
        Dim lstHoursDay13 As New ArrayList
        Dim lstHoursDay14 As New ArrayList


        ' Running tab counter shared by all rows. Each control gets the value right after an
        ' increment, so the first control gets 11, not 10. Example for a four-row grid whose first
        ' row has a ddProject: ddClient 11, ddProject 12, ddTask 13, ddCostCenter 14, ddWorkType
        ' 15. Day 1 then takes 16 to 20 and each later day five more, ending at 85 for the day 14
        ' description, so the next row's ddClient gets 86.
        Dim intTabIndex As Int32 = 10
        ' Row roles are decided only by index. With N rows, rows N-3 and N-2 are treated as
        ' time-off rows and row N-1 as the total row; all earlier rows are ordinary entry rows.
        ' Adding rows at the end of the grid shifts which rows get which treatment. With exactly
        ' two rows, row 0 is taken as a time-off row and row 1 as the total row; with one row,
        ' that row is only the total row.
        For i As Int32 = 0 To Grd.Rows.Count - 1
            Dim ddClient As DropDownList = CType(Grd.Rows(i).FindControl("ddClient"), DropDownList)
            ' The counter moves even when the row has no ddClient. A missing client list leaves a
            ' gap in the numbers instead of shifting every later control in the row down by one.
            intTabIndex = intTabIndex + 1
            If Not ddClient Is Nothing Then ddClient.TabIndex = intTabIndex
            ' These four dropdowns are looked up on every row, the time-off and total rows
            ' included, because the hiding blocks further down reuse these same references.
            Dim ddProject As DropDownList = CType(Grd.Rows(i).FindControl("ddProject"), DropDownList)
            Dim ddTask As DropDownList = CType(Grd.Rows(i).FindControl("ddTask"), DropDownList)
            Dim ddCostCenter As DropDownList = CType(Grd.Rows(i).FindControl("ddCostCenter"), DropDownList)
            Dim ddWorkType As DropDownList = CType(Grd.Rows(i).FindControl("ddWorkType"), DropDownList)

            ' Time-off rows put ddTimeOff in the tab order in place of the project, task,
            ' cost-centre and work-type lists, so such a row spends two dropdown slots, client
            ' then time off, before its day boxes. The total row does not pass this test, so it
            ' gets the four dropdown numbers here even though it hides those lists later.
            If (i = Grd.Rows.Count - 3) Or (i = Grd.Rows.Count - 2) Then
                ' In a time-off row ddTimeOff takes the number right after ddClient, and the day 1
                ' In box gets the next one after that.
                Dim ddTimeOff As DropDownList = CType(Grd.Rows(i).FindControl("ddTimeOff"), DropDownList)
                intTabIndex = intTabIndex + 1
                ddTimeOff.TabIndex = intTabIndex
            Else
                ' ddProject may be absent from a row, and then no number is spent on it. In the
                ' worked example ddTask would then get 12 instead of 13, and every later control
                ' in that row moves down by one.
                If Not ddProject Is Nothing Then
                    intTabIndex = intTabIndex + 1
                    ddProject.TabIndex = intTabIndex
                End If
                ' Task, cost-centre and work-type lists are numbered in this fixed order after the
                ' project list, with no Nothing check.
                intTabIndex = intTabIndex + 1
                ddTask.TabIndex = intTabIndex
                intTabIndex = intTabIndex + 1
                ddCostCenter.TabIndex = intTabIndex
                intTabIndex = intTabIndex + 1
                ddWorkType.TabIndex = intTabIndex
            End If

            ' Day 1 has five controls that each take one tab slot in a fixed order: In, Out,
            ' Hours, Per, then the description. Every later day block repeats this order, so each
            ' day uses exactly five numbers per row; in the worked example day 1 holds 16 to 20.
            ' Boxes that the time-off and total blocks hide later are numbered too, so their
            ' numbers are used up, but hidden server controls are not rendered and leave no tab
            ' stop.
            Dim txtDay1In As TextBox = CType(Grd.Rows(i).FindControl("txtDay1In"), TextBox)
            intTabIndex = intTabIndex + 1
            txtDay1In.TabIndex = intTabIndex

            Dim txtDay1Out As TextBox = CType(Grd.Rows(i).FindControl("txtDay1Out"), TextBox)
            intTabIndex = intTabIndex + 1
            txtDay1Out.TabIndex = intTabIndex

            Dim txtDay1Hours As TextBox = CType(Grd.Rows(i).FindControl("txtDay1Hours"), TextBox)
            intTabIndex = intTabIndex + 1
            txtDay1Hours.TabIndex = intTabIndex

            Dim txtDay1Per As TextBox = CType(Grd.Rows(i).FindControl("txtDay1Per"), TextBox)
            intTabIndex = intTabIndex + 1
            txtDay1Per.TabIndex = intTabIndex

            ' The description box is found under the ID txtDescription1, not in the txtDay1
            ' pattern of the other four boxes. When objTimesheetSetup.UseGeoMap is off, the HP1
            ' link in this row is hidden. The link never gets a tab number, so this check does not
            ' move the counter.
            Dim txtDay1Desc As TextBox = CType(Grd.Rows(i).FindControl("txtDescription1"), TextBox)
            If Not objTimesheetSetup.UseGeoMap Then
                Dim HP1 As HyperLink = CType(Grd.Rows(i).FindControl("HP1"), HyperLink)
                HP1.Visible = False
            End If

            ' After the description is numbered, the row's Hours box ID is added to the day 1
            ' list. The In, Out and Hours boxes then go with day number 1 to SetJavaScritpCal.
            ' This happens for every row, the time-off and total rows included, before those rows
            ' hide any boxes further down.
            intTabIndex = intTabIndex + 1
            txtDay1Desc.TabIndex = intTabIndex

            'start
            lstHoursDay1.Add(txtDay1Hours.ClientID)

            'end

            SetJavaScritpCal(txtDay1In, txtDay1Out, txtDay1Hours, 1)

            'start
            Dim txtDay2In As TextBox = CType(Grd.Rows(i).FindControl("txtDay2In"), TextBox)
            ' Day 2 repeats the day 1 pattern with the txtDay2 boxes, txtDescription2 and HP2. In
            ' the worked example its In box gets 21 and its description 25, and its Hours ID goes
            ' to the day 2 list.
            intTabIndex = intTabIndex + 1
            txtDay2In.TabIndex = intTabIndex

            Dim txtDay2Out As TextBox = CType(Grd.Rows(i).FindControl("txtDay2Out"), TextBox)
            intTabIndex = intTabIndex + 1
            txtDay2Out.TabIndex = intTabIndex

            Dim txtDay2Hours As TextBox = CType(Grd.Rows(i).FindControl("txtDay2Hours"), TextBox)
            intTabIndex = intTabIndex + 1
            txtDay2Hours.TabIndex = intTabIndex

            Dim txtDay2Per As TextBox = CType(Grd.Rows(i).FindControl("txtDay2Per"), TextBox)
            intTabIndex = intTabIndex + 1
            txtDay2Per.TabIndex = intTabIndex

            Dim txtDay2Desc As TextBox = CType(Grd.Rows(i).FindControl("txtDescription2"), TextBox)
            If Not objTimesheetSetup.UseGeoMap Then
                Dim HP2 As HyperLink = CType(Grd.Rows(i).FindControl("HP2"), HyperLink)
                HP2.Visible = False
            End If
            intTabIndex = intTabIndex + 1
            txtDay2Desc.TabIndex = intTabIndex
            'start
            lstHoursDay2.Add(txtDay2Hours.ClientID)
            'end
            SetJavaScritpCal(txtDay2In, txtDay2Out, txtDay2Hours, 2)

            'start
            Dim txtDay3In As TextBox = CType(Grd.Rows(i).FindControl("txtDay3In"), TextBox)
            ' Day 3: In box 26 through description 30 in the worked example. Its Hours ID goes to
            ' the day 3 list and day number 3 is passed on.
            intTabIndex = intTabIndex + 1
            txtDay3In.TabIndex = intTabIndex

            Dim txtDay3Out As TextBox = CType(Grd.Rows(i).FindControl("txtDay3Out"), TextBox)
            intTabIndex = intTabIndex + 1
            txtDay3Out.TabIndex = intTabIndex

            Dim txtDay3Hours As TextBox = CType(Grd.Rows(i).FindControl("txtDay3Hours"), TextBox)
            intTabIndex = intTabIndex + 1
            txtDay3Hours.TabIndex = intTabIndex

            Dim txtDay3Per As TextBox = CType(Grd.Rows(i).FindControl("txtDay3Per"), TextBox)
            intTabIndex = intTabIndex + 1
            txtDay3Per.TabIndex = intTabIndex

            Dim txtDay3Desc As TextBox = CType(Grd.Rows(i).FindControl("txtDescription3"), TextBox)
            If Not objTimesheetSetup.UseGeoMap Then
                Dim HP3 As HyperLink = CType(Grd.Rows(i).FindControl("HP3"), HyperLink)
                HP3.Visible = False
            End If
            intTabIndex = intTabIndex + 1
            txtDay3Desc.TabIndex = intTabIndex
            'start
            lstHoursDay3.Add(txtDay3Hours.ClientID)
            'end
            SetJavaScritpCal(txtDay3In, txtDay3Out, txtDay3Hours, 3)

            'start
            Dim txtDay4In As TextBox = CType(Grd.Rows(i).FindControl("txtDay4In"), TextBox)
            ' Day 4: numbers 31 to 35 in the worked example; the map link checked here is HP4.
            intTabIndex = intTabIndex + 1
            txtDay4In.TabIndex = intTabIndex

            Dim txtDay4Out As TextBox = CType(Grd.Rows(i).FindControl("txtDay4Out"), TextBox)
            intTabIndex = intTabIndex + 1
            txtDay4Out.TabIndex = intTabIndex

            Dim txtDay4Hours As TextBox = CType(Grd.Rows(i).FindControl("txtDay4Hours"), TextBox)
            intTabIndex = intTabIndex + 1
            txtDay4Hours.TabIndex = intTabIndex

            Dim txtDay4Per As TextBox = CType(Grd.Rows(i).FindControl("txtDay4Per"), TextBox)
            intTabIndex = intTabIndex + 1
            txtDay4Per.TabIndex = intTabIndex

            Dim txtDay4Desc As TextBox = CType(Grd.Rows(i).FindControl("txtDescription4"), TextBox)
            If Not objTimesheetSetup.UseGeoMap Then
                Dim HP4 As HyperLink = CType(Grd.Rows(i).FindControl("HP4"), HyperLink)
                HP4.Visible = False
            End If
            intTabIndex = intTabIndex + 1
            txtDay4Desc.TabIndex = intTabIndex
            'start
            lstHoursDay4.Add(txtDay4Hours.ClientID)
            'end
            SetJavaScritpCal(txtDay4In, txtDay4Out, txtDay4Hours, 4)

            'start
            Dim txtDay5In As TextBox = CType(Grd.Rows(i).FindControl("txtDay5In"), TextBox)
            ' Day 5: numbers 36 to 40 in the worked example.
            intTabIndex = intTabIndex + 1
            txtDay5In.TabIndex = intTabIndex

            Dim txtDay5Out As TextBox = CType(Grd.Rows(i).FindControl("txtDay5Out"), TextBox)
            intTabIndex = intTabIndex + 1
            txtDay5Out.TabIndex = intTabIndex

            Dim txtDay5Hours As TextBox = CType(Grd.Rows(i).FindControl("txtDay5Hours"), TextBox)
            intTabIndex = intTabIndex + 1
            txtDay5Hours.TabIndex = intTabIndex

            Dim txtDay5Per As TextBox = CType(Grd.Rows(i).FindControl("txtDay5Per"), TextBox)
            intTabIndex = intTabIndex + 1
            txtDay5Per.TabIndex = intTabIndex

            Dim txtDay5Desc As TextBox = CType(Grd.Rows(i).FindControl("txtDescription5"), TextBox)
            If Not objTimesheetSetup.UseGeoMap Then
                Dim HP5 As HyperLink = CType(Grd.Rows(i).FindControl("HP5"), HyperLink)
                HP5.Visible = False
            End If

            intTabIndex = intTabIndex + 1
            txtDay5Desc.TabIndex = intTabIndex
            'start
            lstHoursDay5.Add(txtDay5Hours.ClientID)
            'end
            SetJavaScritpCal(txtDay5In, txtDay5Out, txtDay5Hours, 5)

            'start
            Dim txtDay6In As TextBox = CType(Grd.Rows(i).FindControl("txtDay6In"), TextBox)
            ' Day 6: numbers 41 to 45 in the worked example.
            intTabIndex = intTabIndex + 1
            txtDay6In.TabIndex = intTabIndex

            Dim txtDay6Out As TextBox = CType(Grd.Rows(i).FindControl("txtDay6Out"), TextBox)
            intTabIndex = intTabIndex + 1
            txtDay6Out.TabIndex = intTabIndex

            Dim txtDay6Hours As TextBox = CType(Grd.Rows(i).FindControl("txtDay6Hours"), TextBox)
            intTabIndex = intTabIndex + 1
            txtDay6Hours.TabIndex = intTabIndex

            Dim txtDay6Per As TextBox = CType(Grd.Rows(i).FindControl("txtDay6Per"), TextBox)
            intTabIndex = intTabIndex + 1
            txtDay6Per.TabIndex = intTabIndex

            Dim txtDay6Desc As TextBox = CType(Grd.Rows(i).FindControl("txtDescription6"), TextBox)
            If Not objTimesheetSetup.UseGeoMap Then
                Dim HP6 As HyperLink = CType(Grd.Rows(i).FindControl("HP6"), HyperLink)
                HP6.Visible = False
            End If
            intTabIndex = intTabIndex + 1
            txtDay6Desc.TabIndex = intTabIndex
            'start
            lstHoursDay6.Add(txtDay6Hours.ClientID)
            'end
            SetJavaScritpCal(txtDay6In, txtDay6Out, txtDay6Hours, 6)

            'start
            Dim txtDay7In As TextBox = CType(Grd.Rows(i).FindControl("txtDay7In"), TextBox)
            ' Day 7: numbers 46 to 50 in the worked example. This is the last day whose totals are
            ' passed on for every period type.
            intTabIndex = intTabIndex + 1
            txtDay7In.TabIndex = intTabIndex

            Dim txtDay7Out As TextBox = CType(Grd.Rows(i).FindControl("txtDay7Out"), TextBox)
            intTabIndex = intTabIndex + 1
            txtDay7Out.TabIndex = intTabIndex

            Dim txtDay7Hours As TextBox = CType(Grd.Rows(i).FindControl("txtDay7Hours"), TextBox)
            intTabIndex = intTabIndex + 1
            txtDay7Hours.TabIndex = intTabIndex

            Dim txtDay7Per As TextBox = CType(Grd.Rows(i).FindControl("txtDay7Per"), TextBox)
            intTabIndex = intTabIndex + 1
            txtDay7Per.TabIndex = intTabIndex

            Dim txtDay7Desc As TextBox = CType(Grd.Rows(i).FindControl("txtDescription7"), TextBox)
            If Not objTimesheetSetup.UseGeoMap Then
                Dim HP7 As HyperLink = CType(Grd.Rows(i).FindControl("HP7"), HyperLink)
                HP7.Visible = False
            End If
            intTabIndex = intTabIndex + 1
            txtDay7Desc.TabIndex = intTabIndex
            'start
            lstHoursDay7.Add(txtDay7Hours.ClientID)
            'end
            SetJavaScritpCal(txtDay7In, txtDay7Out, txtDay7Hours, 7)

            'start
            Dim txtDay8In As TextBox = CType(Grd.Rows(i).FindControl("txtDay8In"), TextBox)
            ' Days 8 to 14 are set up on every row regardless of the period type. Their boxes are
            ' looked up, numbered and passed to SetJavaScritpCal even when their totals are not
            ' wired after the loop, so the row template must contain them. Day 8 takes 51 to 55 in
            ' the worked example.
            intTabIndex = intTabIndex + 1
            txtDay8In.TabIndex = intTabIndex

            Dim txtDay8Out As TextBox = CType(Grd.Rows(i).FindControl("txtDay8Out"), TextBox)
            intTabIndex = intTabIndex + 1
            txtDay8Out.TabIndex = intTabIndex

            Dim txtDay8Hours As TextBox = CType(Grd.Rows(i).FindControl("txtDay8Hours"), TextBox)
            intTabIndex = intTabIndex + 1
            txtDay8Hours.TabIndex = intTabIndex

            Dim txtDay8Per As TextBox = CType(Grd.Rows(i).FindControl("txtDay8Per"), TextBox)
            intTabIndex = intTabIndex + 1
            txtDay8Per.TabIndex = intTabIndex

            Dim txtDay8Desc As TextBox = CType(Grd.Rows(i).FindControl("txtDescription8"), TextBox)
            If Not objTimesheetSetup.UseGeoMap Then
                Dim HP8 As HyperLink = CType(Grd.Rows(i).FindControl("HP8"), HyperLink)
                HP8.Visible = False
            End If
            intTabIndex = intTabIndex + 1
            txtDay8Desc.TabIndex = intTabIndex
            'start
            lstHoursDay8.Add(txtDay8Hours.ClientID)
            'end
            SetJavaScritpCal(txtDay8In, txtDay8Out, txtDay8Hours, 8)

            'start
            Dim txtDay9In As TextBox = CType(Grd.Rows(i).FindControl("txtDay9In"), TextBox)
            ' Day 9: numbers 56 to 60 in the worked example.
            intTabIndex = intTabIndex + 1
            txtDay9In.TabIndex = intTabIndex

            Dim txtDay9Out As TextBox = CType(Grd.Rows(i).FindControl("txtDay9Out"), TextBox)
            intTabIndex = intTabIndex + 1
            txtDay9Out.TabIndex = intTabIndex

            Dim txtDay9Hours As TextBox = CType(Grd.Rows(i).FindControl("txtDay9Hours"), TextBox)
            intTabIndex = intTabIndex + 1
            txtDay9Hours.TabIndex = intTabIndex

            Dim txtDay9Per As TextBox = CType(Grd.Rows(i).FindControl("txtDay9Per"), TextBox)
            intTabIndex = intTabIndex + 1
            txtDay9Per.TabIndex = intTabIndex

            Dim txtDay9Desc As TextBox = CType(Grd.Rows(i).FindControl("txtDescription9"), TextBox)
            If Not objTimesheetSetup.UseGeoMap Then
                Dim HP9 As HyperLink = CType(Grd.Rows(i).FindControl("HP9"), HyperLink)
                HP9.Visible = False
            End If
            intTabIndex = intTabIndex + 1
            txtDay9Desc.TabIndex = intTabIndex
            'start
            lstHoursDay9.Add(txtDay9Hours.ClientID)
            'end
            SetJavaScritpCal(txtDay9In, txtDay9Out, txtDay9Hours, 9)

            'start
            Dim txtDay10In As TextBox = CType(Grd.Rows(i).FindControl("txtDay10In"), TextBox)
            ' Day 10: numbers 61 to 65 in the worked example.
            intTabIndex = intTabIndex + 1
            txtDay10In.TabIndex = intTabIndex


            Dim txtDay10Out As TextBox = CType(Grd.Rows(i).FindControl("txtDay10Out"), TextBox)

            intTabIndex = intTabIndex + 1
            txtDay10Out.TabIndex = intTabIndex

            Dim txtDay10Hours As TextBox = CType(Grd.Rows(i).FindControl("txtDay10Hours"), TextBox)
            intTabIndex = intTabIndex + 1
            txtDay10Hours.TabIndex = intTabIndex

            Dim txtDay10Per As TextBox = CType(Grd.Rows(i).FindControl("txtDay10Per"), TextBox)
            intTabIndex = intTabIndex + 1
            txtDay10Per.TabIndex = intTabIndex


            Dim txtDay10Desc As TextBox = CType(Grd.Rows(i).FindControl("txtDescription10"), TextBox)
            If Not objTimesheetSetup.UseGeoMap Then
                Dim HP10 As HyperLink = CType(Grd.Rows(i).FindControl("HP10"), HyperLink)
                HP10.Visible = False
            End If
            intTabIndex = intTabIndex + 1
            txtDay10Desc.TabIndex = intTabIndex
            ' The day 10 Hours ID joins its list at the same loop pass as the other days. Index k
            ' in any day list therefore refers to row k of the grid.
            lstHoursDay10.Add(txtDay10Hours.ClientID)

            ' Day number 10 goes with the three day 10 boxes of this row. Each call receives only
            ' one day's In, Out and Hours, so the number passed must match the day whose boxes are
            ' given.
            SetJavaScritpCal(txtDay10In, txtDay10Out, txtDay10Hours, 10)


            'start
            Dim txtDay11In As TextBox = CType(Grd.Rows(i).FindControl("txtDay11In"), TextBox)
            ' Day 11: numbers 66 to 70 in the worked example.
            intTabIndex = intTabIndex + 1
            txtDay11In.TabIndex = intTabIndex
            'start

            Dim txtDay11Out As TextBox = CType(Grd.Rows(i).FindControl("txtDay11Out"), TextBox)

            intTabIndex = intTabIndex + 1
            txtDay11Out.TabIndex = intTabIndex

            Dim txtDay11Hours As TextBox = CType(Grd.Rows(i).FindControl("txtDay11Hours"), TextBox)
            intTabIndex = intTabIndex + 1
            txtDay11Hours.TabIndex = intTabIndex

            Dim txtDay11Per As TextBox = CType(Grd.Rows(i).FindControl("txtDay11Per"), TextBox)
            intTabIndex = intTabIndex + 1
            txtDay11Per.TabIndex = intTabIndex

            Dim txtDay11Desc As TextBox = CType(Grd.Rows(i).FindControl("txtDescription11"), TextBox)
            If Not objTimesheetSetup.UseGeoMap Then
                Dim HP11 As HyperLink = CType(Grd.Rows(i).FindControl("HP11"), HyperLink)
                HP11.Visible = False
            End If
            intTabIndex = intTabIndex + 1
            txtDay11Desc.TabIndex = intTabIndex
            lstHoursDay11.Add(txtDay11Hours.ClientID)
            ' Day 11 is wired with its own day number 11 and the day 11 list, matching the
            ' position of these boxes in the row.
            SetJavaScritpCal(txtDay11In, txtDay11Out, txtDay11Hours, 11)


            'start
            Dim txtDay12In As TextBox = CType(Grd.Rows(i).FindControl("txtDay12In"), TextBox)
            ' Day 12: numbers 71 to 75 in the worked example.
            intTabIndex = intTabIndex + 1
            txtDay12In.TabIndex = intTabIndex


            Dim txtDay12Out As TextBox = CType(Grd.Rows(i).FindControl("txtDay12Out"), TextBox)

            intTabIndex = intTabIndex + 1
            txtDay12Out.TabIndex = intTabIndex

            Dim txtDay12Hours As TextBox = CType(Grd.Rows(i).FindControl("txtDay12Hours"), TextBox)
            intTabIndex = intTabIndex + 1
            txtDay12Hours.TabIndex = intTabIndex

            Dim txtDay12Per As TextBox = CType(Grd.Rows(i).FindControl("txtDay12Per"), TextBox)
            intTabIndex = intTabIndex + 1
            txtDay12Per.TabIndex = intTabIndex

            Dim txtDay12Desc As TextBox = CType(Grd.Rows(i).FindControl("txtDescription12"), TextBox)
            If Not objTimesheetSetup.UseGeoMap Then
                Dim HP12 As HyperLink = CType(Grd.Rows(i).FindControl("HP12"), HyperLink)
                HP12.Visible = False
            End If
            intTabIndex = intTabIndex + 1
            txtDay12Desc.TabIndex = intTabIndex
            lstHoursDay12.Add(txtDay12Hours.ClientID)
            SetJavaScritpCal(txtDay12In, txtDay12Out, txtDay12Hours, 12)

            'start
            Dim txtDay13In As TextBox = CType(Grd.Rows(i).FindControl("txtDay13In"), TextBox)
            ' Day 13: numbers 76 to 80 in the worked example.
            intTabIndex = intTabIndex + 1
            txtDay13In.TabIndex = intTabIndex


            Dim txtDay13Out As TextBox = CType(Grd.Rows(i).FindControl("txtDay13Out"), TextBox)

            intTabIndex = intTabIndex + 1
            txtDay13Out.TabIndex = intTabIndex

            Dim txtDay13Hours As TextBox = CType(Grd.Rows(i).FindControl("txtDay13Hours"), TextBox)
            intTabIndex = intTabIndex + 1
            txtDay13Hours.TabIndex = intTabIndex

            Dim txtDay13Per As TextBox = CType(Grd.Rows(i).FindControl("txtDay13Per"), TextBox)
            intTabIndex = intTabIndex + 1
            txtDay13Per.TabIndex = intTabIndex

            Dim txtDay13Desc As TextBox = CType(Grd.Rows(i).FindControl("txtDescription13"), TextBox)
            If Not objTimesheetSetup.UseGeoMap Then
                Dim HP13 As HyperLink = CType(Grd.Rows(i).FindControl("HP13"), HyperLink)
                HP13.Visible = False
            End If
            intTabIndex = intTabIndex + 1
            txtDay13Desc.TabIndex = intTabIndex
            lstHoursDay13.Add(txtDay13Hours.ClientID)
            SetJavaScritpCal(txtDay13In, txtDay13Out, txtDay13Hours, 13)


            'start
            Dim txtDay14In As TextBox = CType(Grd.Rows(i).FindControl("txtDay14In"), TextBox)
            ' Day 14 closes the row: In 81 through description 85 in the worked example, so the
            ' next row starts its ddClient at 86. An ordinary row with a ddProject uses 75
            ' numbers, one without it uses 74, and a time-off row uses 72.
            intTabIndex = intTabIndex + 1
            txtDay14In.TabIndex = intTabIndex


            Dim txtDay14Out As TextBox = CType(Grd.Rows(i).FindControl("txtDay14Out"), TextBox)

            intTabIndex = intTabIndex + 1
            txtDay14Out.TabIndex = intTabIndex

            Dim txtDay14Hours As TextBox = CType(Grd.Rows(i).FindControl("txtDay14Hours"), TextBox)
            intTabIndex = intTabIndex + 1
            txtDay14Hours.TabIndex = intTabIndex

            Dim txtDay14Per As TextBox = CType(Grd.Rows(i).FindControl("txtDay14Per"), TextBox)
            intTabIndex = intTabIndex + 1
            txtDay14Per.TabIndex = intTabIndex

            Dim txtDay14Desc As TextBox = CType(Grd.Rows(i).FindControl("txtDescription14"), TextBox)
            If Not objTimesheetSetup.UseGeoMap Then
                Dim HP14 As HyperLink = CType(Grd.Rows(i).FindControl("HP14"), HyperLink)
                HP14.Visible = False
            End If
            intTabIndex = intTabIndex + 1
            txtDay14Desc.TabIndex = intTabIndex
            lstHoursDay14.Add(txtDay14Hours.ClientID)
            ' This is the last per-day call for the row. Everything after this point only changes
            ' visibility, validation and cell layout, so it does not touch the tab counter.
            SetJavaScritpCal(txtDay14In, txtDay14Out, txtDay14Hours, 14)

            ' Time-off rows keep the client list and each day's Hours and description boxes and
            ' drop everything else: the four other dropdowns, the In, Out and Per boxes, their
            ' validators and mask extenders, and the map links. The same index test as the
            ' tab-order step is used, so both parts agree on which rows are time-off rows.
            If (i = Grd.Rows.Count - 3) Or (i = Grd.Rows.Count - 2) Then
                ' ddTimeOff is fetched again because the earlier reference lived only inside the
                ' tab-order branch. It is made visible only in these rows; on other rows its
                ' visibility stays as the template sets it.
                Dim ddTimeOff As DropDownList = CType(Grd.Rows(i).FindControl("ddTimeOff"), DropDownList)
                ddTimeOff.Visible = True
                ' Automatic postback on the client list is switched off in these rows, so changing
                ' the selection here does not post the page back by itself.
                ddClient.AutoPostBack = False
                ddClient.Visible = True
                ' ddProject is again checked for Nothing, while ddTask, ddCostCenter and
                ' ddWorkType are hidden directly.
                If Not ddProject Is Nothing Then ddProject.Visible = False
                ddTask.Visible = False
                ddCostCenter.Visible = False
                ddWorkType.Visible = False

                ' For each day only In, Out and Per are hidden. The Hours box and the description
                ' box stay, so a time-off row shows one hours box and one description box per day.
                txtDay1In.Visible = False
                txtDay1Out.Visible = False
                txtDay1Per.Visible = False

                ' The regular-expression and range validators and the masked edit extenders tied
                ' to the hidden boxes are disabled along with them. A new input added to the day
                ' template and hidden here needs the same treatment for its own validators and
                ' extenders.
                CType(Grd.Rows(i).FindControl("rev_txtDay1In"), RegularExpressionValidator).Enabled = False

                CType(Grd.Rows(i).FindControl("MEE_txtDay1In"), AjaxControlToolkit.MaskedEditExtender).Enabled = False

                CType(Grd.Rows(i).FindControl("rev_txtDay1Out"), RegularExpressionValidator).Enabled = False
                CType(Grd.Rows(i).FindControl("MEE_txtDay1Out"), AjaxControlToolkit.MaskedEditExtender).Enabled = False
                CType(Grd.Rows(i).FindControl("rv_txtDay1Per"), RangeValidator).Enabled = False
                ' The map link is hidden here whatever UseGeoMap says. Time-off rows never show
                ' it, while ordinary rows follow the setting from the tab-order step.
                Dim HP1 As HyperLink = CType(Grd.Rows(i).FindControl("HP1"), HyperLink)
                HP1.Visible = False


                ' Days 2 to 14 repeat the day 1 steps with their own numbered IDs: the txtDayN
                ' boxes, rev_txtDayNIn and rev_txtDayNOut, MEE_txtDayNIn and MEE_txtDayNOut,
                ' rv_txtDayNPer and HPN. Each lookup is cast and used directly, so each of these
                ' controls has to exist in the row.
                txtDay2In.Visible = False
                txtDay2Out.Visible = False
                txtDay2Per.Visible = False
                CType(Grd.Rows(i).FindControl("rev_txtDay2In"), RegularExpressionValidator).Enabled = False
                CType(Grd.Rows(i).FindControl("MEE_txtDay2In"), AjaxControlToolkit.MaskedEditExtender).Enabled = False
                CType(Grd.Rows(i).FindControl("rev_txtDay2Out"), RegularExpressionValidator).Enabled = False
                CType(Grd.Rows(i).FindControl("MEE_txtDay2Out"), AjaxControlToolkit.MaskedEditExtender).Enabled = False
                CType(Grd.Rows(i).FindControl("rv_txtDay2Per"), RangeValidator).Enabled = False
                Dim HP2 As HyperLink = CType(Grd.Rows(i).FindControl("HP2"), HyperLink)
                HP2.Visible = False


                txtDay3In.Visible = False
                txtDay3Out.Visible = False
                txtDay3Per.Visible = False
                CType(Grd.Rows(i).FindControl("rev_txtDay3In"), RegularExpressionValidator).Enabled = False

                CType(Grd.Rows(i).FindControl("MEE_txtDay3In"), AjaxControlToolkit.MaskedEditExtender).Enabled = False

                CType(Grd.Rows(i).FindControl("rev_txtDay3Out"), RegularExpressionValidator).Enabled = False
                CType(Grd.Rows(i).FindControl("MEE_txtDay3Out"), AjaxControlToolkit.MaskedEditExtender).Enabled = False
                CType(Grd.Rows(i).FindControl("rv_txtDay3Per"), RangeValidator).Enabled = False
                Dim HP3 As HyperLink = CType(Grd.Rows(i).FindControl("HP3"), HyperLink)
                HP3.Visible = False


                txtDay4In.Visible = False
                txtDay4Out.Visible = False
                txtDay4Per.Visible = False
                CType(Grd.Rows(i).FindControl("rev_txtDay4In"), RegularExpressionValidator).Enabled = False

                CType(Grd.Rows(i).FindControl("MEE_txtDay4In"), AjaxControlToolkit.MaskedEditExtender).Enabled = False

                CType(Grd.Rows(i).FindControl("rev_txtDay4Out"), RegularExpressionValidator).Enabled = False
                CType(Grd.Rows(i).FindControl("MEE_txtDay4Out"), AjaxControlToolkit.MaskedEditExtender).Enabled = False
                CType(Grd.Rows(i).FindControl("rv_txtDay4Per"), RangeValidator).Enabled = False
                Dim HP4 As HyperLink = CType(Grd.Rows(i).FindControl("HP4"), HyperLink)
                HP4.Visible = False


                txtDay5In.Visible = False
                txtDay5Out.Visible = False
                txtDay5Per.Visible = False

                CType(Grd.Rows(i).FindControl("rev_txtDay5In"), RegularExpressionValidator).Enabled = False

                CType(Grd.Rows(i).FindControl("MEE_txtDay5In"), AjaxControlToolkit.MaskedEditExtender).Enabled = False

                CType(Grd.Rows(i).FindControl("rev_txtDay5Out"), RegularExpressionValidator).Enabled = False
                CType(Grd.Rows(i).FindControl("MEE_txtDay5Out"), AjaxControlToolkit.MaskedEditExtender).Enabled = False
                CType(Grd.Rows(i).FindControl("rv_txtDay5Per"), RangeValidator).Enabled = False
                Dim HP5 As HyperLink = CType(Grd.Rows(i).FindControl("HP5"), HyperLink)
                HP5.Visible = False


                txtDay6In.Visible = False
                txtDay6Out.Visible = False
                txtDay6Per.Visible = False

                CType(Grd.Rows(i).FindControl("rev_txtDay6In"), RegularExpressionValidator).Enabled = False

                CType(Grd.Rows(i).FindControl("MEE_txtDay6In"), AjaxControlToolkit.MaskedEditExtender).Enabled = False

                CType(Grd.Rows(i).FindControl("rev_txtDay6Out"), RegularExpressionValidator).Enabled = False
                CType(Grd.Rows(i).FindControl("MEE_txtDay6Out"), AjaxControlToolkit.MaskedEditExtender).Enabled = False
                CType(Grd.Rows(i).FindControl("rv_txtDay6Per"), RangeValidator).Enabled = False
                Dim HP6 As HyperLink = CType(Grd.Rows(i).FindControl("HP6"), HyperLink)
                HP6.Visible = False


                txtDay7In.Visible = False
                txtDay7Out.Visible = False
                txtDay7Per.Visible = False

                CType(Grd.Rows(i).FindControl("rev_txtDay7In"), RegularExpressionValidator).Enabled = False

                CType(Grd.Rows(i).FindControl("MEE_txtDay7In"), AjaxControlToolkit.MaskedEditExtender).Enabled = False

                CType(Grd.Rows(i).FindControl("rev_txtDay7Out"), RegularExpressionValidator).Enabled = False
                CType(Grd.Rows(i).FindControl("MEE_txtDay7Out"), AjaxControlToolkit.MaskedEditExtender).Enabled = False
                CType(Grd.Rows(i).FindControl("rv_txtDay7Per"), RangeValidator).Enabled = False
                Dim HP7 As HyperLink = CType(Grd.Rows(i).FindControl("HP7"), HyperLink)
                HP7.Visible = False
                'Start
                txtDay8In.Visible = False
                ' Days 8 to 14 get the same hiding in time-off rows whatever the period type,
                ' matching the way they were numbered and wired above.
                txtDay8Out.Visible = False
                txtDay8Per.Visible = False

                CType(Grd.Rows(i).FindControl("rev_txtDay8In"), RegularExpressionValidator).Enabled = False

                CType(Grd.Rows(i).FindControl("MEE_txtDay8In"), AjaxControlToolkit.MaskedEditExtender).Enabled = False

                CType(Grd.Rows(i).FindControl("rev_txtDay8Out"), RegularExpressionValidator).Enabled = False
                CType(Grd.Rows(i).FindControl("MEE_txtDay8Out"), AjaxControlToolkit.MaskedEditExtender).Enabled = False
                CType(Grd.Rows(i).FindControl("rv_txtDay8Per"), RangeValidator).Enabled = False
                Dim HP8 As HyperLink = CType(Grd.Rows(i).FindControl("HP8"), HyperLink)
                HP8.Visible = False


                txtDay9In.Visible = False
                txtDay9Out.Visible = False
                txtDay9Per.Visible = False

                CType(Grd.Rows(i).FindControl("rev_txtDay9In"), RegularExpressionValidator).Enabled = False

                CType(Grd.Rows(i).FindControl("MEE_txtDay9In"), AjaxControlToolkit.MaskedEditExtender).Enabled = False

                CType(Grd.Rows(i).FindControl("rev_txtDay9Out"), RegularExpressionValidator).Enabled = False
                CType(Grd.Rows(i).FindControl("MEE_txtDay9Out"), AjaxControlToolkit.MaskedEditExtender).Enabled = False
                CType(Grd.Rows(i).FindControl("rv_txtDay9Per"), RangeValidator).Enabled = False
                Dim HP9 As HyperLink = CType(Grd.Rows(i).FindControl("HP9"), HyperLink)
                HP9.Visible = False
                'end



                txtDay10In.Visible = False
                txtDay10Out.Visible = False
                txtDay10Per.Visible = False
                CType(Grd.Rows(i).FindControl("rev_txtDay10In"), RegularExpressionValidator).Enabled = False

                CType(Grd.Rows(i).FindControl("MEE_txtDay10In"), AjaxControlToolkit.MaskedEditExtender).Enabled = False

                CType(Grd.Rows(i).FindControl("rev_txtDay10Out"), RegularExpressionValidator).Enabled = False
                CType(Grd.Rows(i).FindControl("MEE_txtDay10Out"), AjaxControlToolkit.MaskedEditExtender).Enabled = False
                CType(Grd.Rows(i).FindControl("rv_txtDay10Per"), RangeValidator).Enabled = False
                Dim HP10 As HyperLink = CType(Grd.Rows(i).FindControl("HP10"), HyperLink)
                HP10.Visible = False


                'start
                txtDay11In.Visible = False
                txtDay11Out.Visible = False
                txtDay11Per.Visible = False

                CType(Grd.Rows(i).FindControl("rev_txtDay11In"), RegularExpressionValidator).Enabled = False

                CType(Grd.Rows(i).FindControl("MEE_txtDay11In"), AjaxControlToolkit.MaskedEditExtender).Enabled = False

                CType(Grd.Rows(i).FindControl("rev_txtDay11Out"), RegularExpressionValidator).Enabled = False
                CType(Grd.Rows(i).FindControl("MEE_txtDay11Out"), AjaxControlToolkit.MaskedEditExtender).Enabled = False
                CType(Grd.Rows(i).FindControl("rv_txtDay11Per"), RangeValidator).Enabled = False
                Dim HP11 As HyperLink = CType(Grd.Rows(i).FindControl("HP11"), HyperLink)
                HP11.Visible = False
                'end


                'start
                txtDay12In.Visible = False
                txtDay12Out.Visible = False
                txtDay12Per.Visible = False

                CType(Grd.Rows(i).FindControl("rev_txtDay12In"), RegularExpressionValidator).Enabled = False

                CType(Grd.Rows(i).FindControl("MEE_txtDay12In"), AjaxControlToolkit.MaskedEditExtender).Enabled = False

                CType(Grd.Rows(i).FindControl("rev_txtDay12Out"), RegularExpressionValidator).Enabled = False
                CType(Grd.Rows(i).FindControl("MEE_txtDay12Out"), AjaxControlToolkit.MaskedEditExtender).Enabled = False
                CType(Grd.Rows(i).FindControl("rv_txtDay12Per"), RangeValidator).Enabled = False
                Dim HP12 As HyperLink = CType(Grd.Rows(i).FindControl("HP12"), HyperLink)
                HP12.Visible = False
                'end

                'start
                txtDay13In.Visible = False
                txtDay13Out.Visible = False
                txtDay13Per.Visible = False

                CType(Grd.Rows(i).FindControl("rev_txtDay13In"), RegularExpressionValidator).Enabled = False

                CType(Grd.Rows(i).FindControl("MEE_txtDay13In"), AjaxControlToolkit.MaskedEditExtender).Enabled = False

                CType(Grd.Rows(i).FindControl("rev_txtDay13Out"), RegularExpressionValidator).Enabled = False
                CType(Grd.Rows(i).FindControl("MEE_txtDay13Out"), AjaxControlToolkit.MaskedEditExtender).Enabled = False
                CType(Grd.Rows(i).FindControl("rv_txtDay13Per"), RangeValidator).Enabled = False
                Dim HP13 As HyperLink = CType(Grd.Rows(i).FindControl("HP13"), HyperLink)
                HP13.Visible = False
                'end

                'start
                txtDay14In.Visible = False
                txtDay14Out.Visible = False
                txtDay14Per.Visible = False

                CType(Grd.Rows(i).FindControl("rev_txtDay14In"), RegularExpressionValidator).Enabled = False

                CType(Grd.Rows(i).FindControl("MEE_txtDay14In"), AjaxControlToolkit.MaskedEditExtender).Enabled = False

                CType(Grd.Rows(i).FindControl("rev_txtDay14Out"), RegularExpressionValidator).Enabled = False
                CType(Grd.Rows(i).FindControl("MEE_txtDay14Out"), AjaxControlToolkit.MaskedEditExtender).Enabled = False
                CType(Grd.Rows(i).FindControl("rv_txtDay14Per"), RangeValidator).Enabled = False
                Dim HP14 As HyperLink = CType(Grd.Rows(i).FindControl("HP14"), HyperLink)
                HP14.Visible = False
                'end

                Grd.Rows(i).Cells(1).Text = "<B> Time Off </B>"
                ' Cell 1 now carries the Time Off label. Cell 2 is widened with the span from
                ' FixColumnSpan, and cells 3 and 4 are hidden so the widened cell takes their
                ' place in the row.
                Grd.Rows(i).Cells(2).ColumnSpan = FixColumnSpan()
                Grd.Rows(i).Cells(3).Visible = False
                Grd.Rows(i).Cells(4).Visible = False

            End If

            ' The total row is the last row. It hides more than a time-off row: besides the
            ' dropdowns and the In, Out and Per boxes, each day's description box goes too,
            ' leaving the Hours boxes as the only day inputs in the row. ddClient and ddTimeOff
            ' are not changed here.
            If ((i = Grd.Rows.Count - 1)) Then
                If Not ddProject Is Nothing Then
                    ddProject.Visible = False
                End If
                ddTask.Visible = False
                ddCostCenter.Visible = False
                ddWorkType.Visible = False
                ' Unlike the time-off rows, the description box of each day is hidden here as
                ' well.
                txtDay1Desc.Visible = False
                txtDay1In.Visible = False
                txtDay1Out.Visible = False
                txtDay1Per.Visible = False

                ' Validators, extenders and map links are turned off exactly as in the time-off
                ' rows, day by day through day 14.
                CType(Grd.Rows(i).FindControl("rev_txtDay1In"), RegularExpressionValidator).Enabled = False

                CType(Grd.Rows(i).FindControl("MEE_txtDay1In"), AjaxControlToolkit.MaskedEditExtender).Enabled = False

                CType(Grd.Rows(i).FindControl("rev_txtDay1Out"), RegularExpressionValidator).Enabled = False
                CType(Grd.Rows(i).FindControl("MEE_txtDay1Out"), AjaxControlToolkit.MaskedEditExtender).Enabled = False
                CType(Grd.Rows(i).FindControl("rv_txtDay1Per"), RangeValidator).Enabled = False
                Dim HP1 As HyperLink = CType(Grd.Rows(i).FindControl("HP1"), HyperLink)
                HP1.Visible = False


                ' Day 2 of the total row, like each later day, hides the description box first and
                ' then the same boxes, validators, extenders and link as in the time-off rows.
                txtDay2Desc.Visible = False
                txtDay2In.Visible = False
                txtDay2Out.Visible = False
                txtDay2Per.Visible = False

                CType(Grd.Rows(i).FindControl("rev_txtDay2In"), RegularExpressionValidator).Enabled = False

                CType(Grd.Rows(i).FindControl("MEE_txtDay2In"), AjaxControlToolkit.MaskedEditExtender).Enabled = False

                CType(Grd.Rows(i).FindControl("rev_txtDay2Out"), RegularExpressionValidator).Enabled = False
                CType(Grd.Rows(i).FindControl("MEE_txtDay2Out"), AjaxControlToolkit.MaskedEditExtender).Enabled = False
                CType(Grd.Rows(i).FindControl("rv_txtDay2Per"), RangeValidator).Enabled = False
                Dim HP2 As HyperLink = CType(Grd.Rows(i).FindControl("HP2"), HyperLink)
                HP2.Visible = False


                txtDay3Desc.Visible = False
                txtDay3In.Visible = False
                txtDay3Out.Visible = False
                txtDay3Per.Visible = False

                CType(Grd.Rows(i).FindControl("rev_txtDay3In"), RegularExpressionValidator).Enabled = False

                CType(Grd.Rows(i).FindControl("MEE_txtDay3In"), AjaxControlToolkit.MaskedEditExtender).Enabled = False

                CType(Grd.Rows(i).FindControl("rev_txtDay3Out"), RegularExpressionValidator).Enabled = False
                CType(Grd.Rows(i).FindControl("MEE_txtDay3Out"), AjaxControlToolkit.MaskedEditExtender).Enabled = False
                CType(Grd.Rows(i).FindControl("rv_txtDay3Per"), RangeValidator).Enabled = False
                Dim HP3 As HyperLink = CType(Grd.Rows(i).FindControl("HP3"), HyperLink)
                HP3.Visible = False

                txtDay4Desc.Visible = False
                txtDay4In.Visible = False
                txtDay4Out.Visible = False
                txtDay4Per.Visible = False
                CType(Grd.Rows(i).FindControl("rev_txtDay4In"), RegularExpressionValidator).Enabled = False

                CType(Grd.Rows(i).FindControl("MEE_txtDay4In"), AjaxControlToolkit.MaskedEditExtender).Enabled = False

                CType(Grd.Rows(i).FindControl("rev_txtDay4Out"), RegularExpressionValidator).Enabled = False
                CType(Grd.Rows(i).FindControl("MEE_txtDay4Out"), AjaxControlToolkit.MaskedEditExtender).Enabled = False
                CType(Grd.Rows(i).FindControl("rv_txtDay4Per"), RangeValidator).Enabled = False
                Dim HP4 As HyperLink = CType(Grd.Rows(i).FindControl("HP4"), HyperLink)
                HP4.Visible = False

                txtDay5Desc.Visible = False
                txtDay5In.Visible = False
                txtDay5Out.Visible = False
                txtDay5Per.Visible = False
                CType(Grd.Rows(i).FindControl("rev_txtDay5In"), RegularExpressionValidator).Enabled = False

                CType(Grd.Rows(i).FindControl("MEE_txtDay5In"), AjaxControlToolkit.MaskedEditExtender).Enabled = False

                CType(Grd.Rows(i).FindControl("rev_txtDay5Out"), RegularExpressionValidator).Enabled = False
                CType(Grd.Rows(i).FindControl("MEE_txtDay5Out"), AjaxControlToolkit.MaskedEditExtender).Enabled = False
                CType(Grd.Rows(i).FindControl("rv_txtDay5Per"), RangeValidator).Enabled = False
                Dim HP5 As HyperLink = CType(Grd.Rows(i).FindControl("HP5"), HyperLink)
                HP5.Visible = False

                txtDay6Desc.Visible = False
                txtDay6In.Visible = False
                txtDay6Out.Visible = False
                txtDay6Per.Visible = False

                CType(Grd.Rows(i).FindControl("rev_txtDay6In"), RegularExpressionValidator).Enabled = False

                CType(Grd.Rows(i).FindControl("MEE_txtDay6In"), AjaxControlToolkit.MaskedEditExtender).Enabled = False

                CType(Grd.Rows(i).FindControl("rev_txtDay6Out"), RegularExpressionValidator).Enabled = False
                CType(Grd.Rows(i).FindControl("MEE_txtDay6Out"), AjaxControlToolkit.MaskedEditExtender).Enabled = False
                CType(Grd.Rows(i).FindControl("rv_txtDay6Per"), RangeValidator).Enabled = False
                Dim HP6 As HyperLink = CType(Grd.Rows(i).FindControl("HP6"), HyperLink)
                HP6.Visible = False

                txtDay7Desc.Visible = False
                txtDay7In.Visible = False
                txtDay7Out.Visible = False
                txtDay7Per.Visible = False
                CType(Grd.Rows(i).FindControl("rev_txtDay7In"), RegularExpressionValidator).Enabled = False

                CType(Grd.Rows(i).FindControl("MEE_txtDay7In"), AjaxControlToolkit.MaskedEditExtender).Enabled = False

                CType(Grd.Rows(i).FindControl("rev_txtDay7Out"), RegularExpressionValidator).Enabled = False
                CType(Grd.Rows(i).FindControl("MEE_txtDay7Out"), AjaxControlToolkit.MaskedEditExtender).Enabled = False
                CType(Grd.Rows(i).FindControl("rv_txtDay7Per"), RangeValidator).Enabled = False
                Dim HP7 As HyperLink = CType(Grd.Rows(i).FindControl("HP7"), HyperLink)
                HP7.Visible = False
                'start
                txtDay8Desc.Visible = False
                ' Days 8 to 14 are hidden in the total row for every period type as well, matching
                ' their unconditional setup above.
                txtDay8In.Visible = False
                txtDay8Out.Visible = False
                txtDay8Per.Visible = False
                CType(Grd.Rows(i).FindControl("rev_txtDay8In"), RegularExpressionValidator).Enabled = False

                CType(Grd.Rows(i).FindControl("MEE_txtDay8In"), AjaxControlToolkit.MaskedEditExtender).Enabled = False

                CType(Grd.Rows(i).FindControl("rev_txtDay8Out"), RegularExpressionValidator).Enabled = False
                CType(Grd.Rows(i).FindControl("MEE_txtDay8Out"), AjaxControlToolkit.MaskedEditExtender).Enabled = False
                CType(Grd.Rows(i).FindControl("rv_txtDay8Per"), RangeValidator).Enabled = False
                Dim HP8 As HyperLink = CType(Grd.Rows(i).FindControl("HP8"), HyperLink)
                HP8.Visible = False


                txtDay9Desc.Visible = False
                txtDay9In.Visible = False
                txtDay9Out.Visible = False
                txtDay9Per.Visible = False

                CType(Grd.Rows(i).FindControl("rev_txtDay9In"), RegularExpressionValidator).Enabled = False

                CType(Grd.Rows(i).FindControl("MEE_txtDay9In"), AjaxControlToolkit.MaskedEditExtender).Enabled = False

                CType(Grd.Rows(i).FindControl("rev_txtDay9Out"), RegularExpressionValidator).Enabled = False
                CType(Grd.Rows(i).FindControl("MEE_txtDay9Out"), AjaxControlToolkit.MaskedEditExtender).Enabled = False
                CType(Grd.Rows(i).FindControl("rv_txtDay9Per"), RangeValidator).Enabled = False
                Dim HP9 As HyperLink = CType(Grd.Rows(i).FindControl("HP9"), HyperLink)
                HP9.Visible = False

                'end
                txtDay10Desc.Visible = False
                txtDay10In.Visible = False
                txtDay10Out.Visible = False
                txtDay10Per.Visible = False
                CType(Grd.Rows(i).FindControl("rev_txtDay10In"), RegularExpressionValidator).Enabled = False

                CType(Grd.Rows(i).FindControl("MEE_txtDay10In"), AjaxControlToolkit.MaskedEditExtender).Enabled = False

                CType(Grd.Rows(i).FindControl("rev_txtDay10Out"), RegularExpressionValidator).Enabled = False
                CType(Grd.Rows(i).FindControl("MEE_txtDay10Out"), AjaxControlToolkit.MaskedEditExtender).Enabled = False
                CType(Grd.Rows(i).FindControl("rv_txtDay10Per"), RangeValidator).Enabled = False
                Dim HP10 As HyperLink = CType(Grd.Rows(i).FindControl("HP10"), HyperLink)
                HP10.Visible = False


                'start
                txtDay11Desc.Visible = False
                txtDay11In.Visible = False
                txtDay11Out.Visible = False
                txtDay11Per.Visible = False

                CType(Grd.Rows(i).FindControl("rev_txtDay11In"), RegularExpressionValidator).Enabled = False

                CType(Grd.Rows(i).FindControl("MEE_txtDay11In"), AjaxControlToolkit.MaskedEditExtender).Enabled = False

                CType(Grd.Rows(i).FindControl("rev_txtDay11Out"), RegularExpressionValidator).Enabled = False
                CType(Grd.Rows(i).FindControl("MEE_txtDay11Out"), AjaxControlToolkit.MaskedEditExtender).Enabled = False
                CType(Grd.Rows(i).FindControl("rv_txtDay11Per"), RangeValidator).Enabled = False
                Dim HP11 As HyperLink = CType(Grd.Rows(i).FindControl("HP11"), HyperLink)
                HP11.Visible = False
                'end

                'start
                txtDay12Desc.Visible = False
                txtDay12In.Visible = False
                txtDay12Out.Visible = False
                txtDay12Per.Visible = False

                CType(Grd.Rows(i).FindControl("rev_txtDay12In"), RegularExpressionValidator).Enabled = False

                CType(Grd.Rows(i).FindControl("MEE_txtDay12In"), AjaxControlToolkit.MaskedEditExtender).Enabled = False

                CType(Grd.Rows(i).FindControl("rev_txtDay12Out"), RegularExpressionValidator).Enabled = False
                CType(Grd.Rows(i).FindControl("MEE_txtDay12Out"), AjaxControlToolkit.MaskedEditExtender).Enabled = False
                CType(Grd.Rows(i).FindControl("rv_txtDay12Per"), RangeValidator).Enabled = False
                Dim HP12 As HyperLink = CType(Grd.Rows(i).FindControl("HP12"), HyperLink)
                HP12.Visible = False
                'end

                'start
                txtDay13Desc.Visible = False
                txtDay13In.Visible = False
                txtDay13Out.Visible = False
                txtDay13Per.Visible = False

                CType(Grd.Rows(i).FindControl("rev_txtDay13In"), RegularExpressionValidator).Enabled = False

                CType(Grd.Rows(i).FindControl("MEE_txtDay13In"), AjaxControlToolkit.MaskedEditExtender).Enabled = False

                CType(Grd.Rows(i).FindControl("rev_txtDay13Out"), RegularExpressionValidator).Enabled = False
                CType(Grd.Rows(i).FindControl("MEE_txtDay13Out"), AjaxControlToolkit.MaskedEditExtender).Enabled = False
                CType(Grd.Rows(i).FindControl("rv_txtDay13Per"), RangeValidator).Enabled = False
                Dim HP13 As HyperLink = CType(Grd.Rows(i).FindControl("HP13"), HyperLink)
                HP13.Visible = False
                'end

                'start
                txtDay14Desc.Visible = False
                txtDay14In.Visible = False
                txtDay14Out.Visible = False
                txtDay14Per.Visible = False

                CType(Grd.Rows(i).FindControl("rev_txtDay14In"), RegularExpressionValidator).Enabled = False

                CType(Grd.Rows(i).FindControl("MEE_txtDay14In"), AjaxControlToolkit.MaskedEditExtender).Enabled = False

                CType(Grd.Rows(i).FindControl("rev_txtDay14Out"), RegularExpressionValidator).Enabled = False
                CType(Grd.Rows(i).FindControl("MEE_txtDay14Out"), AjaxControlToolkit.MaskedEditExtender).Enabled = False
                CType(Grd.Rows(i).FindControl("rv_txtDay14Per"), RangeValidator).Enabled = False
                Dim HP14 As HyperLink = CType(Grd.Rows(i).FindControl("HP14"), HyperLink)
                HP14.Visible = False
                'end

                If objTimesheetSetup.ShowClientinTimesheet = True Then
                    ' When the client column is shown, the Total label goes into cell 0, which
                    ' spans FixColumnSpanForLastRow() columns. Cell 1 is hidden so the spanning
                    ' cell takes its place.
                    Grd.Rows(i).Cells(0).Text = "<B> Total </B>"
                    Grd.Rows(i).Cells(0).ColumnSpan = FixColumnSpanForLastRow()
                    Grd.Rows(i).Cells(1).Visible = False

                Else
                    ' Without the client setting, cell 0 stays as it is and cell 1 carries the
                    ' label, with a span one smaller so cells 0 and 1 together cover the same
                    ' columns. For example, if FixColumnSpanForLastRow() returns 5, the first case
                    ' gives cell 0 a span of 5. This case gives cell 0 one column and cell 1 a
                    ' span of 4, again 5 in all.
                    Grd.Rows(i).Cells(1).Text = "<B> Total </B>"
                    Grd.Rows(i).Cells(1).ColumnSpan = FixColumnSpanForLastRow() - 1
                End If
                ' Cells 2, 3 and 4 are hidden in both cases, since the label cell or cells already
                ' cover the leading part of the row.
                Grd.Rows(i).Cells(2).Visible = False
                Grd.Rows(i).Cells(3).Visible = False
                Grd.Rows(i).Cells(4).Visible = False
            End If
        Next

        ' Totals are wired only after the loop, once every row has added its Hours ID, so each
        ' call receives the complete column for its day. Days 1 to 7 are passed on for every
        ' period type.
        AddTotalCalcuation(lstHoursDay1, 1)
        AddTotalCalcuation(lstHoursDay2, 2)
        AddTotalCalcuation(lstHoursDay3, 3)
        AddTotalCalcuation(lstHoursDay4, 4)
        AddTotalCalcuation(lstHoursDay5, 5)
        AddTotalCalcuation(lstHoursDay6, 6)
        AddTotalCalcuation(lstHoursDay7, 7)

        ' Days 8 to 14 are passed on only when the text of the working-day type's
        ' TimesheetPeriodTypeId equals this fixed identifier. For any other period type those
        ' seven lists are built but left unused.
        If objWorkingDayType.TimesheetPeriodTypeId.ToString = "2c175bd5-b6f2-4a28-b1f4-07fbf1c9c3bd" Then
            ' Each day number passed here matches the list built for that day, days 8 to 14 in
            ' order.
            AddTotalCalcuation(lstHoursDay8, 8)
            AddTotalCalcuation(lstHoursDay9, 9)
            AddTotalCalcuation(lstHoursDay10, 10)

            AddTotalCalcuation(lstHoursDay11, 11)
            AddTotalCalcuation(lstHoursDay12, 12)
            AddTotalCalcuation(lstHoursDay13, 13)
            AddTotalCalcuation(lstHoursDay14, 14)
        End If


    End Sub


End Class
