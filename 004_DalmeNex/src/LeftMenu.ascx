<%@ Control Language="C#" AutoEventWireup="false" CodeBehind="LeftMenu.ascx.vb" Inherits="DalmeNex.LeftMenu" %>
<div class="leftmenu">
  <ul>
    <li><a href="Dashboard.aspx">Dashboard</a></li>
    <li><a href="Timesheet.aspx">My Timesheet</a></li>
    <li><a href="TimesheetDetail.aspx">My Timesheet Periods</a></li>
    <li><a href="AccountExpense.aspx">My Expense Sheets</a></li>
    <li><a href="EmployeeTimeOffEntry.aspx">My Time Off</a></li>
    <li><a href="TimesheetApproval.aspx">Timesheet Approval</a></li>
    <li><a href="ExpenseApproval.aspx">Expense Approval</a></li>
    <li><a href="EmployeeTimeOffApproval.aspx">Time Off Approval</a></li>
  </ul>
</div>
