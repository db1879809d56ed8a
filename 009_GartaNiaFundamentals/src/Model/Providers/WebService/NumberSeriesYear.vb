' Reads the per-year records of a number series and advances their counter through the remote
' service. The loaders parse XML replies into a list or a single record. IncrementNextNumber
' returns nothing, so a caller who needs the new value must load the record again afterwards.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.WebService
  Public Class NumberSeriesYear
    Inherits Model.Providers.NumberSeriesYear

#Region "Constructor"

    Public Sub New(provider As WebService.Provider)
      MyBase.New(provider)
    End Sub

#End Region

    Public ReadOnly Property WebServiceProvider As Provider
      Get
        Return DirectCast(Me.Provider, Provider)
      End Get
    End Property

    ''' <summary>
    ''' Returns every year record of one series, or Nothing when the server replies null.
    ''' </summary>
    Public Overrides Function LoadByNumberSeries(numberSeriesId As Integer) As GartaNiaObjectList(Of Model.NumberSeriesYear)
      Dim request As New Provider.Request
      request.Parameters.Add("numberSeriesId", numberSeriesId)
      Dim response As Provider.Response = Me.WebServiceProvider.Execute(Job.LoadByNumberSeriesNumberSeriesYear, request)
      If response.ServerReturnedNull Then Return Nothing
      Dim numberSeriesYear As New GartaNiaObjectList(Of Model.NumberSeriesYear)
      Return GartaNiaObjectList(Of Model.NumberSeriesYear).FromXmlString(Me.Provider.NumberSeriesYear, response.ToString)
    End Function

    ''' <summary>
    ''' The pair of series id and year picks the single record, and a null reply returns Nothing.
    ''' </summary>
    Public Overrides Function LoadByNumberSeriesAndYear(numberSeriesId As Integer, year As Integer) As Model.NumberSeriesYear
      Dim request As New Provider.Request
      request.Parameters.Add("numberSeriesId", numberSeriesId)
      request.Parameters.Add("year", year)
      Dim response As Provider.Response = Me.WebServiceProvider.Execute(Job.LoadByNumberSeriesAndYearNumberSeriesYear, request)
      If response.ServerReturnedNull Then Return Nothing
      Return Model.NumberSeriesYear.FromXml(Me.Provider, response.ToXmlElement)
    End Function

    ''' <summary>
    ''' The change happens only on the server, and any NumberSeriesYear already loaded keeps its old
    ''' value until reloaded.
    ''' </summary>
    Public Overrides Sub IncrementNextNumber(numberSeriesId As Integer, year As Integer)
      Dim request As New Provider.Request
      request.Parameters.Add("numberSeriesId", numberSeriesId)
      request.Parameters.Add("year", year)
      Me.WebServiceProvider.Execute(Job.IncrementNextNumberNumberSeriesYear, request)
    End Sub

  End Class
End Namespace
