' Abstract provider for Model.NumberSeriesYear. Implementations list the years of a number series,
' load one series-year, and advance its next number.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model

Namespace Model.Providers
    Public MustInherit Class NumberSeriesYear
        Inherits ProviderBase(Of Model.NumberSeriesYear)

        Public MustOverride Function LoadByNumberSeries(numberSeriesId As Integer) As GartaNiaObjectList(Of Model.NumberSeriesYear)
        Public MustOverride Function LoadByNumberSeriesAndYear(numberSeriesId As Integer, year As Integer) As Model.NumberSeriesYear
        ''' <summary>
        ''' IncrementNextNumber is a Sub, so a caller that needs the new value must load it again,
        ''' for example through LoadByNumberSeriesAndYear.
        ''' </summary>
        Public MustOverride Sub IncrementNextNumber(numberSeriesId As Integer, year As Integer)

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub


        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As Model.NumberSeriesYear
            Return Model.NumberSeriesYear.FromXml(Me.Provider, currentElement)
        End Function


    End Class
End Namespace
