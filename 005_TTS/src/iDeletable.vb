''' <summary>
''' Marks a record whose rows BaseTable.SetStatus/SetStatusGUID delete physically instead of
''' setting a status.
''' </summary>
Public Interface iDeletable
End Interface
