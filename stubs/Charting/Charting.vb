' Stand-in for the outside library System.Web.DataVisualization (namespace
' System.Web.UI.DataVisualization.Charting): the .NET Framework's Chart control, which Mono does
' not have. A plain renderer: no image is drawn; the Chart writes its titles and one HTML table:
' a row per point position (X label, then per series the Y value and a CSS bar of relative
' length). LegendText and ToolTip keywords #VALX, #VALY, #VAL, #SERIESNAME, #PERCENT and #TOTAL are filled in per point.
' Series, ChartAreas, Legends and Titles are declared in markup (inner collections) or in code.
Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports System.Drawing
Imports System.Globalization

Namespace System.Web.UI.DataVisualization.Charting

    Public Enum SeriesChartType
        Point
        FastPoint
        Bubble
        Line
        Spline
        StepLine
        FastLine
        Bar
        StackedBar
        StackedBar100
        Column
        StackedColumn
        StackedColumn100
        Area
        SplineArea
        StackedArea
        StackedArea100
        Pie
        Doughnut
        Stock
        Candlestick
        Range
        SplineRange
        RangeBar
        RangeColumn
        Radar
        Polar
        ErrorBar
        BoxPlot
        Renko
        ThreeLineBreak
        Kagi
        PointAndFigure
        Funnel
        Pyramid
    End Enum

    Public Enum PointSortOrder
        Ascending
        Descending
    End Enum

    ''' <summary>A collection of named chart elements, indexed by position or by name.</summary>
    Public Class ChartNamedElementCollection(Of T As ChartNamedElement)
        Inherits Collection(Of T)

        Default Public Overloads Property Item(name As String) As T
            Get
                For Each objItem As T In Me
                    If objItem.Name = name Then Return objItem
                Next
                Throw New ArgumentException("A chart element with the name '" & name & "' could not be found in the '" & Me.GetType().Name & "'.")
            End Get
            Set(value As T)
                Dim intIndex As Integer = IndexOf(name)
                If intIndex < 0 Then Add(value) Else MyBase.Item(intIndex) = value
            End Set
        End Property

        Public Overloads Function IndexOf(name As String) As Integer
            For intI As Integer = 0 To Count - 1
                If MyBase.Item(intI).Name = name Then Return intI
            Next
            Return -1
        End Function

        Public Function FindByName(name As String) As T
            Dim intIndex As Integer = IndexOf(name)
            Return If(intIndex < 0, Nothing, MyBase.Item(intIndex))
        End Function
    End Class

    Public MustInherit Class ChartNamedElement
        Public Property Name As String = ""
    End Class

    ''' <summary>Custom properties shared by a series and its points (LegendText, ToolTip, named attributes).</summary>
    Public MustInherit Class DataPointCustomProperties
        Inherits ChartNamedElement

        Private ReadOnly objCustom As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

        Public Property LegendText As String = ""
        Public Property ToolTip As String = ""
        Public Property Label As String = ""
        Public Property Color As Color = Color.Empty
        Public Property IsValueShownAsLabel As Boolean

        ''' <summary>A named custom property such as "PieLabelStyle".</summary>
        Default Public Property Item(name As String) As String
            Get
                Dim strValue As String = Nothing
                objCustom.TryGetValue(name, strValue)
                Return strValue
            End Get
            Set(value As String)
                objCustom(name) = value
            End Set
        End Property
    End Class

    Public Class DataPoint
        Inherits DataPointCustomProperties

        Public Sub New()
        End Sub

        Public Sub New(xValue As Double, yValue As Double)
            Me.XValue = xValue
            Me.YValues = New Double() {yValue}
        End Sub

        Public Property XValue As Double
        Public Property AxisLabel As String = ""
        Public Property YValues As Double() = New Double() {0}
    End Class

    Public Class DataPointCollection
        Inherits Collection(Of DataPoint)

        ''' <summary>Replaces the points with one point per X value, paired by position with each Y list.</summary>
        Public Sub DataBindXY(xValue As IEnumerable, ParamArray yValues As IEnumerable())
            Clear()
            Dim objX As New List(Of Object)
            If xValue IsNot Nothing Then
                For Each objItem As Object In xValue
                    objX.Add(objItem)
                Next
            End If
            Dim objY As New List(Of List(Of Double))
            For Each objList As IEnumerable In yValues
                Dim objValues As New List(Of Double)
                For Each objItem As Object In objList
                    objValues.Add(If(objItem Is Nothing OrElse TypeOf objItem Is DBNull, 0.0, Convert.ToDouble(objItem, CultureInfo.InvariantCulture)))
                Next
                objY.Add(objValues)
            Next
            For intI As Integer = 0 To objX.Count - 1
                Dim objPoint As New DataPoint
                Dim objItem As Object = objX(intI)
                If objItem Is Nothing OrElse TypeOf objItem Is DBNull Then
                    objPoint.XValue = intI + 1
                ElseIf TypeOf objItem Is String Then
                    objPoint.AxisLabel = CStr(objItem)
                    objPoint.XValue = intI + 1
                ElseIf TypeOf objItem Is DateTime Then
                    objPoint.XValue = CDate(objItem).ToOADate()
                    objPoint.AxisLabel = CDate(objItem).ToShortDateString()
                Else
                    objPoint.XValue = Convert.ToDouble(objItem, CultureInfo.InvariantCulture)
                End If
                Dim intIndex As Integer = intI
                objPoint.YValues = objY.Select(Function(l) If(intIndex < l.Count, l(intIndex), 0.0)).ToArray()
                If objPoint.YValues.Length = 0 Then objPoint.YValues = New Double() {0}
                Add(objPoint)
            Next
        End Sub

        Public Function AddXY(xValue As Object, ParamArray yValue As Object()) As Integer
            Dim objPoint As New DataPoint
            If TypeOf xValue Is String Then
                objPoint.AxisLabel = CStr(xValue)
                objPoint.XValue = Count + 1
            Else
                objPoint.XValue = Convert.ToDouble(xValue, CultureInfo.InvariantCulture)
            End If
            objPoint.YValues = yValue.Select(Function(v) Convert.ToDouble(v, CultureInfo.InvariantCulture)).ToArray()
            Add(objPoint)
            Return Count - 1
        End Function
    End Class

    Public Class Series
        Inherits DataPointCustomProperties

        Public Sub New()
        End Sub

        Public Sub New(name As String)
            Me.Name = name
        End Sub

        Public Property ChartType As SeriesChartType = SeriesChartType.Column
        Public Property ChartArea As String = ""
        Public Property Legend As String = ""
        Public Property BorderWidth As Integer = 1

        <PersistenceMode(PersistenceMode.InnerProperty)>
        Public ReadOnly Property Points As New DataPointCollection
    End Class

    Public Class SeriesCollection
        Inherits ChartNamedElementCollection(Of Series)

        Public Overloads Function Add(name As String) As Series
            Dim objSeries As New Series(name)
            Add(objSeries)
            Return objSeries
        End Function
    End Class

    Public Class ChartArea3DStyle
        Public Property Enable3D As Boolean
        Public Property Inclination As Integer = 30
        Public Property Rotation As Integer = 30
    End Class

    Public Class ChartArea
        Inherits ChartNamedElement

        Public Sub New()
        End Sub

        Public Sub New(name As String)
            Me.Name = name
        End Sub

        Public Property BackColor As Color = Color.Empty

        <PersistenceMode(PersistenceMode.InnerProperty)>
        Public ReadOnly Property Area3DStyle As New ChartArea3DStyle
    End Class

    Public Class ChartAreaCollection
        Inherits ChartNamedElementCollection(Of ChartArea)
    End Class

    Public Class Legend
        Inherits ChartNamedElement

        Public Sub New()
        End Sub

        Public Sub New(name As String)
            Me.Name = name
        End Sub

        Public Property Enabled As Boolean = True
        Public Property Title As String = ""
    End Class

    Public Class LegendCollection
        Inherits ChartNamedElementCollection(Of Legend)
    End Class

    Public Class Title
        Inherits ChartNamedElement

        Public Sub New()
        End Sub

        Public Sub New(text As String)
            Me.Text = text
        End Sub

        Public Property Text As String = ""
    End Class

    Public Class TitleCollection
        Inherits ChartNamedElementCollection(Of Title)
    End Class

    ''' <summary>Sorting of series points.</summary>
    Public Class DataManipulator
        ''' <summary>Sorts the series' points by their first Y value.</summary>
        Public Sub Sort(pointSortOrder As PointSortOrder, series As Series)
            Dim objSorted As List(Of DataPoint) = series.Points.ToList()
            objSorted = If(pointSortOrder = PointSortOrder.Descending,
                           objSorted.OrderByDescending(Function(p) p.YValues(0)).ToList(),
                           objSorted.OrderBy(Function(p) p.YValues(0)).ToList())
            series.Points.Clear()
            For Each objPoint As DataPoint In objSorted
                series.Points.Add(objPoint)
            Next
        End Sub
    End Class

    ''' <summary>The chart control, rendered as plain HTML: titles, then one table of points per series.</summary>
    <ParseChildren(True), PersistChildren(False)>
    Public Class Chart
        Inherits WebControl

        <PersistenceMode(PersistenceMode.InnerProperty)>
        Public ReadOnly Property Series As New SeriesCollection
        <PersistenceMode(PersistenceMode.InnerProperty)>
        Public ReadOnly Property ChartAreas As New ChartAreaCollection
        <PersistenceMode(PersistenceMode.InnerProperty)>
        Public ReadOnly Property Legends As New LegendCollection
        <PersistenceMode(PersistenceMode.InnerProperty)>
        Public ReadOnly Property Titles As New TitleCollection
        Public ReadOnly Property DataManipulator As New DataManipulator

        Protected Overrides ReadOnly Property TagKey As HtmlTextWriterTag
            Get
                Return HtmlTextWriterTag.Div
            End Get
        End Property

        Protected Overrides Sub RenderContents(writer As HtmlTextWriter)
            For Each objTitle As Title In Titles
                writer.Write("<div class=""ChartTitle""><b>" & HttpUtility.HtmlEncode(objTitle.Text) & "</b></div>")
            Next
            If Series.Count = 0 Then Return
            Dim bLegend As Boolean = Legends.Count > 0 AndAlso Legends.Any(Function(l) l.Enabled)
            Dim dblMax As Double = 0
            For Each objSeries As Series In Series
                For Each objPoint As DataPoint In objSeries.Points
                    dblMax = Math.Max(dblMax, Math.Abs(objPoint.YValues(0)))
                Next
            Next
            Dim intRows As Integer = Series.Max(Function(s) s.Points.Count)
            ' One row per point position, one column per series; the label is the first non-empty X label at that position.
            writer.Write("<table class=""ChartSeries"" cellspacing=""0"" cellpadding=""2""><tr><th></th>")
            For Each objSeries As Series In Series
                writer.Write("<th colspan=""2"">" & HttpUtility.HtmlEncode(objSeries.Name) & "</th>")
            Next
            writer.Write("</tr>")
            For intRow As Integer = 0 To intRows - 1
                Dim strLabel As String = ""
                For Each objSeries As Series In Series
                    If intRow < objSeries.Points.Count AndAlso objSeries.Points(intRow).AxisLabel.Length > 0 Then
                        Dim dblTotal As Double = objSeries.Points.Sum(Function(p) p.YValues(0))
                        strLabel = If(bLegend AndAlso objSeries.LegendText.Length > 0,
                                      Keywords(objSeries.LegendText, objSeries, objSeries.Points(intRow), dblTotal),
                                      objSeries.Points(intRow).AxisLabel)
                        Exit For
                    End If
                Next
                writer.Write("<tr><td>" & HttpUtility.HtmlEncode(strLabel) & "</td>")
                For Each objSeries As Series In Series
                    If intRow >= objSeries.Points.Count Then
                        writer.Write("<td></td><td></td>")
                        Continue For
                    End If
                    Dim objPoint As DataPoint = objSeries.Points(intRow)
                    Dim dblTotal As Double = objSeries.Points.Sum(Function(p) p.YValues(0))
                    Dim strTip As String = Keywords(If(objPoint.ToolTip.Length > 0, objPoint.ToolTip, objSeries.ToolTip), objSeries, objPoint, dblTotal)
                    Dim intWidth As Integer = If(dblMax = 0, 0, CInt(Math.Round(Math.Abs(objPoint.YValues(0)) / dblMax * 200)))
                    writer.Write("<td style=""text-align:right;""" & If(strTip.Length > 0, " title=""" & HttpUtility.HtmlAttributeEncode(strTip) & """", "") & ">" &
                                 HttpUtility.HtmlEncode(objPoint.YValues(0).ToString(CultureInfo.CurrentCulture)) & "</td>")
                    writer.Write("<td><div style=""background-color:#4a7ebb;height:10px;width:" & intWidth & "px;""></div></td>")
                Next
                writer.Write("</tr>")
            Next
            writer.Write("</table>")
        End Sub

        Private Shared Function Keywords(strText As String, objSeries As Series, objPoint As DataPoint, dblTotal As Double) As String
            If String.IsNullOrEmpty(strText) Then Return ""
            Dim dblY As Double = objPoint.YValues(0)
            Dim strX As String = If(objPoint.AxisLabel.Length > 0, objPoint.AxisLabel, objPoint.XValue.ToString(CultureInfo.CurrentCulture))
            Return strText.Replace("#VALX", strX) _
                          .Replace("#VALY", dblY.ToString(CultureInfo.CurrentCulture)) _
                          .Replace("#VAL", dblY.ToString(CultureInfo.CurrentCulture)) _
                          .Replace("#SERIESNAME", objSeries.Name) _
                          .Replace("#PERCENT", If(dblTotal = 0, "", (dblY / dblTotal).ToString("P2", CultureInfo.CurrentCulture))) _
                          .Replace("#TOTAL", dblTotal.ToString(CultureInfo.CurrentCulture))
        End Function
    End Class

End Namespace
