' Times one service job and renders it as XML. The start time is taken in the constructor, and
' every call to PackXml, each read of Xml included, stamps a new end time, so the elapsed value
' grows with each read. The output nests an element named after the runtime type inside an object
' root, carrying the job, the request's parameter XML and the elapsed milliseconds as attributes.
Imports GartaNia.Fundamentals.Enums

Public Class ServiceTrace
    Implements IDisposable
#Region "Private Fields"
    Private _JobType As Job
    Private _Request As Request
    Private _StartTime As Long
    Private _EndTime As Long
#End Region
#Region "Properties"
    Property JobType As Job
        Get
            Return _JobType
        End Get
        Set
            _JobType = Value
        End Set
    End Property
    Public ReadOnly Property Xml As String
        Get
            Return PackXml()
        End Get
    End Property

    Public ReadOnly Property Params As String
        Get
            Return Me.Request.ToString
        End Get
    End Property

    Public Property Request As Request
        Get
            ' Created lazily so Params and Timer_Tick can use a request even when none was passed
            ' in.
            If _Request Is Nothing Then _Request = New Request
            Return _Request
        End Get
        Set
            _Request = Value
        End Set
    End Property

    Private Property StartTime As Long
        Get
            Return _StartTime
        End Get
        Set
            _StartTime = Value
        End Set
    End Property

    Private Property EndTime As Long
        Get
            Return _EndTime
        End Get
        Set
            _EndTime = Value
        End Set
    End Property

    Public ReadOnly Property ServerLength As Integer
        Get
            ' Ticks are 100 ns, so dividing by TicksPerMillisecond gives milliseconds; Math.Round
            ' rounds halves to even, so 25,000 ticks, 2.5 ms, report 2.
            Return Math.Round((EndTime - StartTime) / TimeSpan.TicksPerMillisecond, 0)
        End Get
    End Property

    Public ReadOnly Property JobString As String
        Get
            Return JobType.ToString
        End Get
    End Property
#End Region

#Region "Timer Handling"

    Private Sub Timer_Tick(sender As Object, e As EventArgs)
        EndTime = Now.Ticks
        ' Parameters.Add appends to an existing key instead of replacing it, so repeated ticks
        ' produce a comma-joined list of elapsed values.
        Me.Request.Parameters.Add("TimeOut_timer_elapsed", ServerLength)
    End Sub

#End Region

#Region "Constructor"
    Sub New(job As Job)
        StartTime = Now.Ticks
        Me.JobType = job
    End Sub
    Sub New(job As Job, request As Request)
        Me.New(job)
        Me.Request = request
    End Sub
#End Region

#Region "Public methods"
    Public Function PackXml() As String
        EndTime = Now.Ticks
        Dim doc As New Xml.XmlDocument
        Dim docElement As Xml.XmlElement = doc.CreateElement("object")
        Dim element As Xml.XmlElement = docElement.OwnerDocument.CreateElement(Me.GetType.Name)
        docElement.AppendChild(element)
        doc.AppendChild(docElement)
        ' The Job enum binds to the Long overload, so this attribute holds the numeric value, not
        ' the name JobString returns.
        SetAttribute(element, "jobType", JobType)
        SetAttribute(element, "params", Params)
        SetAttribute(element, "serverLength", ServerLength)
        Return doc.OuterXml
    End Function

#End Region
#Region "Private methods"
    Private Sub SetAttribute(currentElement As Xml.XmlElement, attributeName As String, attributeValue As String)
        ' Append returns the added attribute, so its value is set in the same statement; an
        ' existing attribute of that name is replaced.
        currentElement.Attributes.Append(currentElement.OwnerDocument.CreateAttribute(attributeName)).Value = attributeValue
    End Sub
    Private Sub SetAttribute(currentElement As Xml.XmlElement, attributeName As String, attributeValue As Long)
        SetAttribute(currentElement, attributeName, attributeValue.ToString)
    End Sub
#End Region
#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Only the flag is set; nothing is released either way, so repeated Dispose calls have no
        ' further effect.
        If Not Me.disposedValue Then
            If disposing Then
            End If
        End If
        Me.disposedValue = True
    End Sub


    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
    End Sub
#End Region

End Class
