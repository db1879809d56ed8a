
Namespace Model
    ''' <summary>
    ''' NumberSeriesYear record. Written from its callers and from the providers that load and save it
    ''' (property names and types as those providers read and write them).
    ''' </summary>
    Public Class NumberSeriesYear
        Inherits GartaNiaObject

        Protected Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Property NumberSeriesYearId As Integer
        Public Property NumberSeriesId As Integer
        Public Property Year As Integer
        Public Property NextNumber As Integer

        Public Shared Function Create(ByVal provider As Provider) As NumberSeriesYear
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return New NumberSeriesYear(provider)
        End Function

        Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim element As System.Xml.XmlElement = MyBase.ToXml(parentElement)
            SetAttribute(element, "numberSeriesYearId", NumberSeriesYearId)
            SetAttribute(element, "numberSeriesId", NumberSeriesId)
            SetAttribute(element, "year", Year)
            SetAttribute(element, "nextNumber", NextNumber)
            Return element
        End Function

        Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As NumberSeriesYear
            If currentElement Is Nothing Then Throw New ArgumentNullException("currentElement")
            Dim result As New NumberSeriesYear(provider)
            result.NumberSeriesYearId = GetInteger(currentElement, "numberSeriesYearId")
            result.NumberSeriesId = GetInteger(currentElement, "numberSeriesId")
            result.Year = GetInteger(currentElement, "year")
            result.NextNumber = GetInteger(currentElement, "nextNumber")
            Return result
        End Function

        Public Shared Function FromXml(ByVal provider As Provider, ByVal parentElement As System.Xml.XmlElement, ByVal name As String) As NumberSeriesYear
            Dim element As System.Xml.XmlElement = TryCast(parentElement.SelectSingleNode(name), System.Xml.XmlElement)
            If element Is Nothing Then Return Nothing
            Return FromXml(provider, TryCast(element.FirstChild, System.Xml.XmlElement))
        End Function

        Public Shared Function FromUserFriendlyXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement, ByVal version As String) As NumberSeriesYear
            Return FromXml(provider, currentElement)
        End Function

        Public Shared Function LoadByNumberSeries(ByVal provider As Provider, numberSeriesId As Integer) As GartaNiaObjectList(Of Model.NumberSeriesYear)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.NumberSeriesYear.LoadByNumberSeries(numberSeriesId)
        End Function

        Public Shared Function LoadByNumberSeriesAndYear(ByVal provider As Provider, numberSeriesId As Integer, year As Integer) As Model.NumberSeriesYear
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.NumberSeriesYear.LoadByNumberSeriesAndYear(numberSeriesId, year)
        End Function

        Public Shared Sub IncrementNextNumber(ByVal provider As Provider, numberSeriesId As Integer, year As Integer)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            provider.NumberSeriesYear.IncrementNextNumber(numberSeriesId, year)
        End Sub
    End Class
End Namespace
