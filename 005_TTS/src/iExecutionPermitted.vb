''' <summary>
''' Marks a table class for which BaseTable.ExecuteQuery may run the given SQL.
''' </summary>
Public Interface iExecutionPermitted
End Interface
