' Stand-in for the outside library Microsoft.ReportViewer.WebForms (namespace
' Microsoft.Reporting.WebForms), which no package registry serves and Mono lacks. A plain renderer:
' the ReportViewer reads LocalReport.ReportPath (an .rdlc file, RDL XML of any schema year) for the
' report title and the fields of each DataSet, and writes the title and an HTML table with one
' column per field and one row per row of the ReportDataSource whose Name is the DataSet's name.
' Title: the text of the first Textbox named like "*title*" with a literal value, else the first
' Textbox with a literal value, else the file name. Layout, grouping, expressions and paging of the
' .rdlc are not rebuilt. Only ProcessingMode.Local is rendered.
Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports System.IO
Imports System.Xml.Linq

Namespace Microsoft.Reporting.WebForms

    Public Enum ProcessingMode
        Local = 0
        Remote = 1
    End Enum

    ''' <summary>A named set of rows for the report: a DataTable, DataView, DataSet or list of objects.</summary>
    Public Class ReportDataSource
        Public Sub New()
        End Sub

        Public Sub New(name As String)
            Me.Name = name
        End Sub

        Public Sub New(name As String, dataSourceValue As Object)
            Me.Name = name
            Me.Value = dataSourceValue
        End Sub

        Public Property Name As String = ""
        Public Property Value As Object
        Public Property DataSourceId As String = ""
    End Class

    Public Class ReportDataSourceCollection
        Inherits Collection(Of ReportDataSource)

        Default Public Overloads ReadOnly Property Item(name As String) As ReportDataSource
            Get
                For Each objSource As ReportDataSource In Me
                    If String.Equals(objSource.Name, name, StringComparison.OrdinalIgnoreCase) Then Return objSource
                Next
                Return Nothing
            End Get
        End Property
    End Class

    ''' <summary>The locally processed report: its definition file and its data.</summary>
    Public Class LocalReport
        Public Property ReportPath As String = ""
        Public Property DisplayName As String = ""

        <PersistenceMode(PersistenceMode.InnerProperty)>
        Public ReadOnly Property DataSources As New ReportDataSourceCollection

        ''' <summary>Nothing is cached: the report is read again when it is rendered.</summary>
        Public Sub Refresh()
        End Sub

        ''' <summary>Writes the report's title and data table.</summary>
        Friend Sub RenderHtml(writer As HtmlTextWriter)
            Dim objDoc As XDocument
            Try
                objDoc = XDocument.Load(ReportPath)
            Catch ex As Exception
                writer.Write("<div class=""ReportError"">" & HttpUtility.HtmlEncode("An error occurred during local report processing. The report definition '" & ReportPath & "' could not be read: " & ex.Message) & "</div>")
                Return
            End Try

            writer.Write("<h2 class=""ReportTitle"">" & HttpUtility.HtmlEncode(GetTitle(objDoc)) & "</h2>")
            For Each objDataSet As XElement In objDoc.Descendants().Where(Function(x) x.Name.LocalName = "DataSet")
                Dim strName As String = If(CStr(objDataSet.Attribute("Name")), "")
                Dim objFields As New List(Of KeyValuePair(Of String, String))
                For Each objField As XElement In objDataSet.Descendants().Where(Function(x) x.Name.LocalName = "Field")
                    Dim strFieldName As String = CStr(objField.Attribute("Name"))
                    Dim objDataField As XElement = objField.Elements().FirstOrDefault(Function(x) x.Name.LocalName = "DataField")
                    objFields.Add(New KeyValuePair(Of String, String)(strFieldName, If(objDataField Is Nothing, strFieldName, objDataField.Value)))
                Next
                Dim objSource As ReportDataSource = DataSources(strName)
                If objSource Is Nothing AndAlso DataSources.Count = 1 Then objSource = DataSources(0)
                If objSource Is Nothing Then
                    writer.Write("<div class=""ReportError"">" & HttpUtility.HtmlEncode("A data source instance has not been supplied for the data source '" & strName & "'.") & "</div>")
                    Continue For
                End If
                RenderTable(writer, objFields, objSource.Value)
            Next
        End Sub

        Private Function GetTitle(objDoc As XDocument) As String
            Dim strFirst As String = Nothing
            For Each objBox As XElement In objDoc.Descendants().Where(Function(x) x.Name.LocalName = "Textbox")
                Dim strText As String = String.Concat(objBox.Descendants().Where(Function(x) x.Name.LocalName = "Value").Select(Function(x) x.Value))
                If strText.Trim().Length = 0 OrElse strText.TrimStart().StartsWith("=") Then Continue For
                If If(CStr(objBox.Attribute("Name")), "").IndexOf("title", StringComparison.OrdinalIgnoreCase) >= 0 Then Return strText
                If strFirst Is Nothing Then strFirst = strText
            Next
            If strFirst IsNot Nothing Then Return strFirst
            If DisplayName.Length > 0 Then Return DisplayName
            Return Path.GetFileNameWithoutExtension(ReportPath)
        End Function

        Private Shared Sub RenderTable(writer As HtmlTextWriter, objFields As List(Of KeyValuePair(Of String, String)), objValue As Object)
            writer.Write("<table class=""ReportTable"" border=""1"" cellspacing=""0"" cellpadding=""3"" style=""border-collapse:collapse;""><thead><tr>")
            For Each objField In objFields
                writer.Write("<th>" & HttpUtility.HtmlEncode(objField.Key) & "</th>")
            Next
            writer.Write("</tr></thead><tbody>")
            If TypeOf objValue Is DataSet Then
                objValue = If(CType(objValue, DataSet).Tables.Count > 0, CType(objValue, DataSet).Tables(0), Nothing)
            End If
            If TypeOf objValue Is DataTable Then objValue = CType(objValue, DataTable).DefaultView
            If TypeOf objValue Is IEnumerable Then
                For Each objRow As Object In CType(objValue, IEnumerable)
                    writer.Write("<tr>")
                    For Each objField In objFields
                        writer.Write("<td>" & HttpUtility.HtmlEncode(FieldText(objRow, objField.Value)) & "</td>")
                    Next
                    writer.Write("</tr>")
                Next
            End If
            writer.Write("</tbody></table>")
        End Sub

        Private Shared Function FieldText(objRow As Object, strField As String) As String
            Dim objItem As Object = Nothing
            If TypeOf objRow Is DataRowView Then
                Dim objView As DataRowView = CType(objRow, DataRowView)
                If objView.Row.Table.Columns.Contains(strField) Then objItem = objView(strField)
            ElseIf TypeOf objRow Is DataRow Then
                Dim objDataRow As DataRow = CType(objRow, DataRow)
                If objDataRow.Table.Columns.Contains(strField) Then objItem = objDataRow(strField)
            ElseIf objRow IsNot Nothing Then
                Dim objProperty = objRow.GetType().GetProperty(strField)
                If objProperty IsNot Nothing Then objItem = objProperty.GetValue(objRow, Nothing)
            End If
            If objItem Is Nothing OrElse TypeOf objItem Is DBNull Then Return ""
            If TypeOf objItem Is DateTime AndAlso CDate(objItem).TimeOfDay = TimeSpan.Zero Then Return CDate(objItem).ToShortDateString()
            Return Convert.ToString(objItem, Globalization.CultureInfo.CurrentCulture)
        End Function
    End Class

    ''' <summary>The report viewer control: renders its local report as a title and an HTML table.</summary>
    <ParseChildren(True), PersistChildren(False)>
    Public Class ReportViewer
        Inherits WebControl

        Public Property ProcessingMode As ProcessingMode = ProcessingMode.Local

        <PersistenceMode(PersistenceMode.InnerProperty)>
        Public ReadOnly Property LocalReport As New LocalReport

        Public Sub Reset()
            _LocalReport = New LocalReport
        End Sub

        Protected Overrides ReadOnly Property TagKey As HtmlTextWriterTag
            Get
                Return HtmlTextWriterTag.Div
            End Get
        End Property

        Protected Overrides Sub RenderContents(writer As HtmlTextWriter)
            If ProcessingMode = ProcessingMode.Local AndAlso Not String.IsNullOrEmpty(LocalReport.ReportPath) Then
                LocalReport.RenderHtml(writer)
            End If
        End Sub
    End Class

End Namespace
