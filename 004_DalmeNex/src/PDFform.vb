Imports MigraDocCore.DocumentObjectModel
Imports MigraDocCore.DocumentObjectModel.Tables

' Builds the PDF export of a grid: a MigraDoc document with one table, a heading row of the
' DataTable's column names and then one row for each data row.
Public Class PDFform
    Private dtData As DataTable

    Public Sub New(ByVal dtTable As DataTable)
        dtData = dtTable
    End Sub

    Public Function CreateDocument() As Document
        Dim objDocument As New Document
        Dim objSection As Section = objDocument.AddSection()
        Dim objTable As Table = objSection.AddTable()
        Dim objRow As Row
        Dim i As Integer
        ' The columns share the printable width of an A4 page (21 cm less 2.5 cm margins each side).
        Dim dblWidth As Double = 16 / Math.Max(dtData.Columns.Count, 1)

        objDocument.Info.Title = dtData.TableName
        objDocument.Styles("Normal").Font.Size = 9
        objTable.Borders.Width = 0.5
        For i = 0 To dtData.Columns.Count - 1
            objTable.AddColumn(Unit.FromCentimeter(dblWidth))
        Next
        objRow = objTable.AddRow()
        objRow.HeadingFormat = True
        objRow.Format.Font.Bold = True
        For i = 0 To dtData.Columns.Count - 1
            objRow.Cells(i).AddParagraph(dtData.Columns(i).ColumnName)
        Next
        For Each objDataRow As DataRow In dtData.Rows
            objRow = objTable.AddRow()
            For i = 0 To dtData.Columns.Count - 1
                objRow.Cells(i).AddParagraph(objDataRow(i).ToString())
            Next
        Next
        Return objDocument
    End Function
End Class
