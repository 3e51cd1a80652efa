' Keeps per-request state for a preferences page: one item object and one collection object per
' settings area, a master reference, and a marker string per area.
Imports System.Web.UI
Partial Public Class Preference
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Every one of these objects is created whenever the page instance is constructed.
    ''' </summary>
    Dim objOrganization As New TTS.Organization
    Dim objOrganizations As New TTS.Organizations
    Dim objGeneralPreferences As New TTS.GeneralPreferences
    Dim objGeneralPreferencess As New TTS.GeneralPreferencess
    Dim objTaskSetup As New TTS.TaskSetup
    Dim objTaskSetups As New TTS.TaskSetups
    Dim objInvoiceSetup As New TTS.InvoiceSetup
    Dim objInvoiceSetups As New TTS.InvoiceSetups
    Dim objProjectSetup As New TTS.ProjectSetup
    Dim objProjectSetups As New TTS.ProjectSetups
    Dim objTimeOffSetup As New TTS.TimeOffSetup
    Dim objTimeOffSetups As New TTS.TimeOffSetups
    Dim objExpenseSetup As New TTS.ExpenseSetup
    Dim objExpenseSetups As New TTS.ExpenseSetups
    Dim objTimesheetSetup As New TTS.TimesheetSetup
    Dim objTimesheetSetups As New TTS.TimesheetSetups
    ''' <summary>
    ''' Stays Nothing until assigned elsewhere in the class.
    ''' </summary>
    Dim mst As Master_Templates_Main
    ''' <summary>
    ''' Only Organization starts as "active"; the other markers start empty.
    ''' </summary>
    Dim strActiveOrganization As String = "active"
    Dim strActiveGeneralPreferences As String = ""
    Dim strActiveInvoiceSetup As String = ""
    Dim strActiveTaskSetup As String = ""
    Dim strActiveProjectSetup As String = ""
    Dim strActiveTimeOffSetup As String = ""
    Dim strActiveExpenseSetup As String = ""
    Dim strActiveTimesheetSetup As String = ""

End Class
