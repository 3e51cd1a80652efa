<%@ WebService Language="C#" CodeBehind="EmployeeLayout.asmx.vb" Class="DalmeNex.EmployeeLayout" %>
