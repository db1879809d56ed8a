' Defines the abstract contract for number series: loading by type or by id, Save, Delete, and
' three Boolean checks that each take a series id. Concrete providers implement the data access.
' FromXml converts an XML element into a series through the model's shared parser, passing along
' this provider's Provider.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model

Namespace Model.Providers


    ''' <summary>
    ''' Contract for number series. LoadByType filters by Model.NumberSeries.NumberSeriesType.
    ''' </summary>
    Public MustInherit Class NumberSeries
        Inherits ProviderBase(Of Model.NumberSeries)

        Public MustOverride Function LoadByType(type As Model.NumberSeries.NumberSeriesType) As GartaNiaObjectList(Of Model.NumberSeries)
        Public MustOverride Function LoadById(numberSeriesId As Integer) As Model.NumberSeries
        Public MustOverride Function Save(numberSeries As Model.NumberSeries) As Integer
        ''' <summary>
        ''' Delete is a Sub with no return value, so a caller learns of a failure only through an
        ''' exception.
        ''' </summary>
        Public MustOverride Sub Delete(numberSeriesId As Integer)
        ''' <summary>
        ''' CheckName tests displayName and CheckNameEquation tests equation, each against a given
        ''' numberSeriesId.
        ''' </summary>
        Public MustOverride Function CheckName(numberSeriesId As Integer, displayName As String) As Boolean
        Public MustOverride Function CheckNameEquation(numberSeriesId As Integer, equation As String) As Boolean
        ''' <summary>
        ''' IsUse takes only the series id and returns a Boolean, unlike the two checks above, which
        ''' also take a string to test.
        ''' </summary>
        Public MustOverride Function IsUse(numberSeriesId As Integer) As Boolean

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub


        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As Model.NumberSeries
            Return Model.NumberSeries.FromXml(Me.Provider, currentElement)
        End Function
    End Class

End Namespace
