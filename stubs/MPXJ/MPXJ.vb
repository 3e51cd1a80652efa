' Stand-in for the outside library MPXJ for .NET (namespaces net.sf.mpxj, net.sf.mpxj.mpp,
' net.sf.mpxj.mpx, net.sf.mpxj.reader), which no package registry serves. Microsoft Project's binary
' .mpp format is NOT rebuilt: MPPReader reads a plain PLAN FILE instead, and MPXWriter writes the
' same format, so an export can be imported again. A binary .mpp (OLE2 compound file) raises
' MPXJException saying so.
'
' PLAN FILE FORMAT (text, UTF-8, comma-separated, quotes as in CSV: "a ""b"", c" is one field):
'   - the first non-empty line is the header; column names are matched case-insensitively and in
'     any order; unknown columns are ignored; lines starting with # and empty lines are skipped.
'   - columns:  ID, Name, OutlineLevel, Start, Finish, Duration, PercentComplete, Notes
'       ID               whole number (default: row number, starting at 0)
'       Name             task name
'       OutlineLevel     0 = the project itself (the first row), 1 = its tasks, 2 = their subtasks...
'                        (default when the column is missing: 0 for the first row, 1 for the others)
'       Start, Finish    yyyy-MM-dd or yyyy-MM-dd HH:mm (also any date the server culture reads)
'       Duration         a number and a unit: m (minutes), h (hours), d (days), w (weeks), mo
'                        (months), e.g. 5d or 7.5h; a bare number means days (default 0d)
'       PercentComplete  0 to 100 (default 0)
'       Notes            free text
'   - a task's parent is the nearest row above it with a smaller OutlineLevel.
'   Example:
'     ID,Name,OutlineLevel,Start,Finish,Duration,PercentComplete,Notes
'     0,Office move,0,2024-03-04,2024-03-29,20d,10,Whole project
'     1,Planning,1,2024-03-04,2024-03-08,5d,100,
'     2,Floor plan,2,2024-03-04,2024-03-05,12h,100,"Rooms, desks"
Imports System.Globalization
Imports System.IO

Namespace net.sf.mpxj

    Public Class MPXJException
        Inherits Exception

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    ''' <summary>Unit of a duration; getName gives m, h, d, w, mo, y or %.</summary>
    Public NotInheritable Class TimeUnit
        Public Shared ReadOnly MINUTES As New TimeUnit("m")
        Public Shared ReadOnly HOURS As New TimeUnit("h")
        Public Shared ReadOnly DAYS As New TimeUnit("d")
        Public Shared ReadOnly WEEKS As New TimeUnit("w")
        Public Shared ReadOnly MONTHS As New TimeUnit("mo")
        Public Shared ReadOnly YEARS As New TimeUnit("y")
        Public Shared ReadOnly PERCENT As New TimeUnit("%")

        Private ReadOnly strName As String

        Private Sub New(name As String)
            strName = name
        End Sub

        Public Function getName() As String
            Return strName
        End Function

        Public Shared Function Parse(name As String) As TimeUnit
            For Each objUnit As TimeUnit In {MINUTES, HOURS, DAYS, WEEKS, MONTHS, YEARS, PERCENT}
                If String.Equals(objUnit.strName, name, StringComparison.OrdinalIgnoreCase) Then Return objUnit
            Next
            Return Nothing
        End Function

        Public Overrides Function ToString() As String
            Return strName
        End Function
    End Class

    ''' <summary>An amount of time in a unit.</summary>
    Public NotInheritable Class Duration
        Private ReadOnly dblDuration As Double
        Private ReadOnly objUnits As TimeUnit

        Private Sub New(duration As Double, units As TimeUnit)
            dblDuration = duration
            objUnits = units
        End Sub

        Public Shared Function getInstance(duration As Double, units As TimeUnit) As Duration
            Return New Duration(duration, units)
        End Function

        Public Function getDuration() As Double
            Return dblDuration
        End Function

        Public Function getUnits() As TimeUnit
            Return objUnits
        End Function

        Public Overrides Function ToString() As String
            Return dblDuration.ToString(CultureInfo.InvariantCulture) & objUnits.getName()
        End Function
    End Class

    ''' <summary>A task of a project plan, with its subtasks.</summary>
    Public Class Task
        Private ReadOnly objFile As ProjectFile
        Private ReadOnly objParent As Task
        Private ReadOnly objChildren As New java.util.ArrayList
        Private strName As String
        Private strNotes As String = ""
        Private objStart As java.util.Date
        Private objFinish As java.util.Date
        Private objDuration As Duration = Duration.getInstance(0, TimeUnit.DAYS)
        Private objPercent As java.lang.Number = New java.lang.Double(0)
        Private objId As java.lang.Integer
        Private objUniqueId As java.lang.Integer
        Private objOutlineLevel As java.lang.Integer

        Friend Sub New(file As ProjectFile, parent As Task)
            objFile = file
            objParent = parent
            objOutlineLevel = New java.lang.Integer(If(parent Is Nothing, 1, parent.getOutlineLevel().intValue() + 1))
        End Sub

        ''' <summary>Adds a subtask.</summary>
        Public Function addTask() As Task
            Dim objTask As New Task(objFile, Me)
            objChildren.add(objTask)
            objFile.Register(objTask)
            Return objTask
        End Function

        Public Function getParentTask() As Task
            Return objParent
        End Function

        Public Function getChildTasks() As java.util.List
            Return objChildren
        End Function

        Public Function getName() As String
            Return strName
        End Function

        Public Sub setName(name As String)
            strName = name
        End Sub

        Public Function getNotes() As String
            Return strNotes
        End Function

        Public Sub setNotes(notes As String)
            strNotes = If(notes, "")
        End Sub

        Public Function getStart() As java.util.Date
            Return objStart
        End Function

        Public Sub setStart(start As java.util.Date)
            objStart = start
        End Sub

        Public Function getFinish() As java.util.Date
            Return objFinish
        End Function

        Public Sub setFinish(finish As java.util.Date)
            objFinish = finish
        End Sub

        Public Function getDuration() As Duration
            Return objDuration
        End Function

        Public Sub setDuration(duration As Duration)
            objDuration = duration
        End Sub

        Public Function getPercentageComplete() As java.lang.Number
            Return objPercent
        End Function

        Public Sub setPercentageComplete(percent As java.lang.Number)
            objPercent = percent
        End Sub

        Public Function getID() As java.lang.Integer
            Return objId
        End Function

        Public Sub setID(id As java.lang.Integer)
            objId = id
        End Sub

        Public Function getUniqueID() As java.lang.Integer
            Return objUniqueId
        End Function

        Public Sub setUniqueID(id As java.lang.Integer)
            objUniqueId = id
        End Sub

        Public Function getOutlineLevel() As java.lang.Integer
            Return objOutlineLevel
        End Function

        Public Sub setOutlineLevel(level As java.lang.Integer)
            objOutlineLevel = level
        End Sub
    End Class

    ''' <summary>A project plan: its tasks, in file order, and the top-level ones.</summary>
    Public Class ProjectFile
        Private ReadOnly objAllTasks As New java.util.ArrayList
        Private ReadOnly objChildTasks As New java.util.ArrayList

        ''' <summary>Adds a top-level task.</summary>
        Public Function addTask() As Task
            Dim objTask As New Task(Me, Nothing)
            objChildTasks.add(objTask)
            Register(objTask)
            Return objTask
        End Function

        Friend Sub Register(objTask As Task)
            objAllTasks.add(objTask)
        End Sub

        ''' <summary>Every task, in the order they were added (file order).</summary>
        Public Function getAllTasks() As java.util.List
            Return objAllTasks
        End Function

        ''' <summary>The top-level tasks.</summary>
        Public Function getChildTasks() As java.util.List
            Return objChildTasks
        End Function
    End Class

    ''' <summary>Reading and writing of the plan file format (see the top of this file).</summary>
    Friend Module PlanFile

        Friend ReadOnly Columns As String() = {"ID", "Name", "OutlineLevel", "Start", "Finish", "Duration", "PercentComplete", "Notes"}

        Friend Function Read(strText As String) As ProjectFile
            Dim objFile As New ProjectFile
            Dim objRecords As List(Of String()) = ParseCsv(strText)
            If objRecords.Count = 0 Then Return objFile
            Dim objHeader As String() = objRecords(0)
            Dim objIndex As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)
            For intI As Integer = 0 To objHeader.Length - 1
                objIndex(objHeader(intI).Trim()) = intI
            Next
            Dim objStack As New List(Of Task)
            For intRow As Integer = 1 To objRecords.Count - 1
                Dim objRecord As String() = objRecords(intRow)
                Dim fnField = Function(strColumn As String) As String
                                  Dim intCol As Integer
                                  If objIndex.TryGetValue(strColumn, intCol) AndAlso intCol < objRecord.Length Then Return objRecord(intCol).Trim()
                                  Return ""
                              End Function
                Dim intLevel As Integer
                If fnField("OutlineLevel").Length > 0 Then
                    intLevel = Integer.Parse(fnField("OutlineLevel"), CultureInfo.InvariantCulture)
                Else
                    intLevel = If(intRow = 1, 0, 1)
                End If
                While objStack.Count > 0 AndAlso objStack(objStack.Count - 1).getOutlineLevel().intValue() >= intLevel
                    objStack.RemoveAt(objStack.Count - 1)
                End While
                Dim objTask As Task = If(objStack.Count = 0, objFile.addTask(), objStack(objStack.Count - 1).addTask())
                objTask.setOutlineLevel(New java.lang.Integer(intLevel))
                objTask.setID(New java.lang.Integer(If(fnField("ID").Length > 0, Integer.Parse(fnField("ID"), CultureInfo.InvariantCulture), intRow - 1)))
                objTask.setUniqueID(objTask.getID())
                objTask.setName(fnField("Name"))
                objTask.setNotes(fnField("Notes"))
                If fnField("Start").Length > 0 Then objTask.setStart(New java.util.Date(ParseDate(fnField("Start"))))
                If fnField("Finish").Length > 0 Then objTask.setFinish(New java.util.Date(ParseDate(fnField("Finish"))))
                objTask.setDuration(ParseDuration(fnField("Duration")))
                If fnField("PercentComplete").Length > 0 Then
                    objTask.setPercentageComplete(New java.lang.Double(Double.Parse(fnField("PercentComplete").TrimEnd("%"c), CultureInfo.InvariantCulture)))
                End If
                objStack.Add(objTask)
            Next
            Return objFile
        End Function

        Private Function ParseDate(strValue As String) As DateTime
            Dim dtValue As DateTime
            If DateTime.TryParseExact(strValue, {"yyyy-MM-dd", "yyyy-MM-dd HH:mm", "yyyy-MM-dd HH:mm:ss", "yyyy-MM-ddTHH:mm", "yyyy-MM-ddTHH:mm:ss"},
                                      CultureInfo.InvariantCulture, DateTimeStyles.None, dtValue) Then Return dtValue
            Return DateTime.Parse(strValue, CultureInfo.CurrentCulture)
        End Function

        Private Function ParseDuration(strValue As String) As Duration
            If strValue.Length = 0 Then Return Duration.getInstance(0, TimeUnit.DAYS)
            Dim intEnd As Integer = 0
            While intEnd < strValue.Length AndAlso (Char.IsDigit(strValue(intEnd)) OrElse strValue(intEnd) = "."c OrElse strValue(intEnd) = "-"c)
                intEnd += 1
            End While
            Dim dblAmount As Double = Double.Parse(strValue.Substring(0, intEnd), CultureInfo.InvariantCulture)
            Dim strUnit As String = strValue.Substring(intEnd).Trim()
            If strUnit.Length = 0 Then Return Duration.getInstance(dblAmount, TimeUnit.DAYS)
            Dim objUnit As TimeUnit = TimeUnit.Parse(strUnit)
            If objUnit Is Nothing Then Throw New MPXJException("Unknown duration unit '" & strUnit & "' in '" & strValue & "'.")
            Return Duration.getInstance(dblAmount, objUnit)
        End Function

        Friend Function Write(objFile As ProjectFile) As String
            Dim objText As New StringBuilder
            objText.Append(String.Join(",", Columns)).Append(vbCrLf)
            For Each objTask As Task In objFile.getAllTasks()
                Dim strFields As String() = {
                    If(objTask.getID() Is Nothing, "", objTask.getID().ToString()),
                    objTask.getName(),
                    objTask.getOutlineLevel().ToString(),
                    If(objTask.getStart() Is Nothing, "", objTask.getStart().ToDateTime().ToString("yyyy-MM-dd HH:mm", CultureInfo.InvariantCulture)),
                    If(objTask.getFinish() Is Nothing, "", objTask.getFinish().ToDateTime().ToString("yyyy-MM-dd HH:mm", CultureInfo.InvariantCulture)),
                    If(objTask.getDuration() Is Nothing, "", objTask.getDuration().ToString()),
                    If(objTask.getPercentageComplete() Is Nothing, "", objTask.getPercentageComplete().ToString()),
                    objTask.getNotes()}
                objText.Append(String.Join(",", strFields.Select(AddressOf Quote))).Append(vbCrLf)
            Next
            Return objText.ToString()
        End Function

        Private Function Quote(strValue As String) As String
            If strValue Is Nothing Then Return ""
            If strValue.IndexOfAny({","c, """"c, ControlChars.Cr, ControlChars.Lf}) < 0 Then Return strValue
            Return """" & strValue.Replace("""", """""") & """"
        End Function

        ''' <summary>Splits CSV text into records; skips empty lines and lines starting with #.</summary>
        Private Function ParseCsv(strText As String) As List(Of String())
            Dim objRecords As New List(Of String())
            Dim objFields As New List(Of String)
            Dim objField As New StringBuilder
            Dim bInQuotes As Boolean = False
            Dim bLineStart As Boolean = True
            Dim intI As Integer = 0
            While intI < strText.Length
                Dim chrC As Char = strText(intI)
                If bLineStart AndAlso Not bInQuotes Then
                    bLineStart = False
                    If chrC = "#"c OrElse chrC = ControlChars.Cr OrElse chrC = ControlChars.Lf Then
                        While intI < strText.Length AndAlso strText(intI) <> ControlChars.Lf
                            intI += 1
                        End While
                        intI += 1
                        bLineStart = True
                        Continue While
                    End If
                End If
                If bInQuotes Then
                    If chrC = """"c Then
                        If intI + 1 < strText.Length AndAlso strText(intI + 1) = """"c Then
                            objField.Append(""""c)
                            intI += 1
                        Else
                            bInQuotes = False
                        End If
                    Else
                        objField.Append(chrC)
                    End If
                ElseIf chrC = """"c Then
                    bInQuotes = True
                ElseIf chrC = ","c Then
                    objFields.Add(objField.ToString())
                    objField.Clear()
                ElseIf chrC = ControlChars.Lf OrElse chrC = ControlChars.Cr Then
                    If chrC = ControlChars.Cr AndAlso intI + 1 < strText.Length AndAlso strText(intI + 1) = ControlChars.Lf Then intI += 1
                    objFields.Add(objField.ToString())
                    objField.Clear()
                    objRecords.Add(objFields.ToArray())
                    objFields.Clear()
                    bLineStart = True
                Else
                    objField.Append(chrC)
                End If
                intI += 1
            End While
            If objFields.Count > 0 OrElse objField.Length > 0 Then
                objFields.Add(objField.ToString())
                objRecords.Add(objFields.ToArray())
            End If
            Return objRecords
        End Function

        ''' <summary>Text of a plan file; a binary .mpp is refused.</summary>
        Friend Function Decode(bytData As Byte()) As String
            If bytData.Length >= 8 AndAlso bytData(0) = &HD0 AndAlso bytData(1) = &HCF AndAlso bytData(2) = &H11 AndAlso bytData(3) = &HE0 Then
                Throw New MPXJException("Binary Microsoft Project (.mpp) files cannot be read here; upload the plan as a plan file (CSV with the columns " & String.Join(",", Columns) & ").")
            End If
            Using objReader As New StreamReader(New MemoryStream(bytData), Encoding.UTF8, True)
                Return objReader.ReadToEnd()
            End Using
        End Function
    End Module

End Namespace

Namespace net.sf.mpxj.reader

    ''' <summary>A reader of project plans.</summary>
    Public Interface ProjectReader
        Function read(stream As java.io.InputStream) As ProjectFile
        Function read(fileName As String) As ProjectFile
    End Interface

End Namespace

Namespace net.sf.mpxj.mpp

    ''' <summary>Reads a plan file (format at the top of MPXJ.vb), not the binary .mpp format.</summary>
    Public Class MPPReader
        Implements reader.ProjectReader

        Public Function read(stream As java.io.InputStream) As ProjectFile Implements reader.ProjectReader.read
            Return PlanFile.Read(PlanFile.Decode(stream.ReadAllBytes()))
        End Function

        Public Function read(fileName As String) As ProjectFile Implements reader.ProjectReader.read
            Return PlanFile.Read(PlanFile.Decode(File.ReadAllBytes(fileName)))
        End Function
    End Class

End Namespace

Namespace net.sf.mpxj.mpx

    ''' <summary>Writes a project as a plan file (format at the top of MPXJ.vb), which MPPReader reads back.</summary>
    Public Class MPXWriter
        Private objLocale As java.util.Locale = java.util.Locale.ENGLISH

        ''' <summary>Kept for callers; the plan file's numbers and dates are culture-independent.</summary>
        Public Sub setLocale(locale As java.util.Locale)
            objLocale = locale
        End Sub

        Public Sub write(projectFile As ProjectFile, fileName As String)
            File.WriteAllText(fileName, PlanFile.Write(projectFile), New UTF8Encoding(False))
        End Sub

        Public Sub write(projectFile As ProjectFile, stream As Stream)
            Dim bytData As Byte() = New UTF8Encoding(False).GetBytes(PlanFile.Write(projectFile))
            stream.Write(bytData, 0, bytData.Length)
        End Sub
    End Class

End Namespace
