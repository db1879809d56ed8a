' Stand-in for Aspose.Tasks (the MS Project library): Project load, task lookup and PDF/TIFF save as
' the GartaNia parts call them. Project XML (MSPDI) files are read with System.Xml.Linq; the task list
' (id, name, start, finish) is written as a plain text table by PDFsharp or System.Drawing.
' Binary .mpp files are not read.

Namespace Aspose.Tasks

    Public Class License
        Public Sub SetLicense(licenseName As String)
            LicenseCheck.Refuse("Aspose.Tasks", licenseName)
        End Sub
    End Class

    ''' <summary>Keys for Task.Get.</summary>
    Public NotInheritable Class Tsk
        Friend ReadOnly Name As String
        Private Sub New(name As String)
            Me.Name = name
        End Sub
        Public Shared ReadOnly Property Calendar As New Tsk("Calendar")
        Public Shared ReadOnly Property Start As New Tsk("Start")
        Public Shared ReadOnly Property Finish As New Tsk("Finish")
    End Class

    Public Class Calendar
        Friend ReadOnly Name As String
        Friend Sub New(name As String)
            Me.Name = name
        End Sub
    End Class

    Public Class Task
        Friend Id As Integer
        Friend Name As String
        Friend StartDate As DateTime
        Friend FinishDate As DateTime
        Friend TaskCalendar As Calendar
        Public ReadOnly Property Children As New StandIn.TaskCollection()

        Public Function [Get](key As Tsk) As Object
            If key Is Tsk.Start Then Return StartDate
            If key Is Tsk.Finish Then Return FinishDate
            If key Is Tsk.Calendar Then Return TaskCalendar
            Return Nothing
        End Function
    End Class

    Public Class Project
        Public ReadOnly Property RootTask As New Task()

        Public Sub New(stream As Stream)
            Dim bytes = PlainRender.ReadAll(stream)
            Dim doc As XDocument
            Try
                doc = XDocument.Load(New MemoryStream(bytes, False))
            Catch ex As Xml.XmlException
                Throw New NotSupportedException("Binary .mpp projects are not read by this stand-in; Project XML files are.", ex)
            End Try
            Dim ns = doc.Root.Name.Namespace
            Dim calendars = doc.Root.Element(ns + "Calendars")?.Elements(ns + "Calendar").ToDictionary(Function(c) CStr(c.Element(ns + "UID")), Function(c) New Calendar(CStr(c.Element(ns + "Name"))))
            For Each t In If(doc.Root.Element(ns + "Tasks")?.Elements(ns + "Task"), Enumerable.Empty(Of XElement)())
                Dim task As New Task() With {.Id = CInt(If(CStr(t.Element(ns + "ID")), "0")), .Name = CStr(t.Element(ns + "Name"))}
                DateTime.TryParse(CStr(t.Element(ns + "Start")), Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, task.StartDate)
                DateTime.TryParse(CStr(t.Element(ns + "Finish")), Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, task.FinishDate)
                Dim uid = CStr(t.Element(ns + "CalendarUID"))
                If calendars IsNot Nothing AndAlso uid IsNot Nothing AndAlso calendars.ContainsKey(uid) Then task.TaskCalendar = calendars(uid)
                If task.Id = 0 Then
                    RootTask.Name = task.Name
                Else
                    RootTask.Children.Add(task)
                End If
            Next
        End Sub

        Private Function Layout(width As Double, height As Double) As List(Of PlainPage)
            Dim rows As New List(Of IList(Of String)) From {New List(Of String) From {"ID", "Name", "Start", "Finish"}}
            For Each t In RootTask.Children
                rows.Add(New List(Of String) From {t.Id.ToString(), t.Name, t.StartDate.ToString("g"), t.FinishDate.ToString("g")})
            Next
            Dim lines = PlainRender.TableLines(rows, New List(Of Double) From {1, 6, 3, 3}, PlainRender.CharsPerLine(width))
            Return PlainRender.Paginate(lines, width, height)
        End Function

        Public Sub Save(fileName As String, format As Saving.SaveFileFormat)
            Using fs As New FileStream(fileName, FileMode.Create, FileAccess.Write)
                Save(fs, format)
            End Using
        End Sub

        Public Sub Save(stream As Stream, format As Saving.SaveFileFormat)
            If format = Saving.SaveFileFormat.TIFF Then
                PlainRender.SavePagesAsImages(Layout(PlainRender.A4Width, PlainRender.A4Height), stream, SdI.ImageFormat.Tiff, 96)
            Else
                PlainRender.WritePdf(Layout(PlainRender.A4Width, PlainRender.A4Height), stream)
            End If
        End Sub

        Public Sub Save(fileName As String, options As Saving.ImageSaveOptions)
            Dim a3 = options.PageSize = Visualization.PageSize.A3
            Using fs As New FileStream(fileName, FileMode.Create, FileAccess.Write)
                Dim pages = Layout(If(a3, 842, PlainRender.A4Width), If(a3, 1191, PlainRender.A4Height))
                If options.Format = Saving.SaveFileFormat.TIFF Then
                    PlainRender.SavePagesAsImages(pages, fs, SdI.ImageFormat.Tiff, 96)
                Else
                    PlainRender.WritePdf(pages, fs)
                End If
            End Using
        End Sub
    End Class

End Namespace

Namespace Aspose.Tasks.StandIn

    Public Class TaskCollection
        Inherits List(Of Task)
        Public Function GetById(id As Integer) As Task
            Return Me.FirstOrDefault(Function(t) t.Id = id)
        End Function
    End Class

End Namespace

Namespace Aspose.Tasks.Saving

    Public Enum SaveFileFormat
        PDF = 1
        TIFF = 7
    End Enum

    Public Class ImageSaveOptions
        Friend ReadOnly Format As SaveFileFormat
        Public Property PresentationFormat As Visualization.PresentationFormat
        Public Property FitContent As Boolean
        Public Property RollUpGanttBars As Boolean
        Public Property DrawNonWorkingTime As Boolean
        Public Property PageSize As Visualization.PageSize = Visualization.PageSize.A4
        Public Sub New(format As SaveFileFormat)
            Me.Format = format
        End Sub
    End Class

End Namespace

Namespace Aspose.Tasks.Visualization

    Public Enum PresentationFormat
        GanttChart = 0
    End Enum

    Public Enum PageSize
        A4 = 0
        A3 = 1
    End Enum

End Namespace
