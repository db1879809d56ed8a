' Manages number series through the remote service: loading by type or id, saving, deleting, and
' three yes/no checks for name, equation and usage. Each method sends named parameters with the
' matching Job and parses the reply. Series objects move as XML, and Boolean answers come from
' CBool over the reply text. A null reply yields Nothing, which becomes False or 0 for the
' value-typed results.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.WebService
  Public Class NumberSeries
    Inherits Model.Providers.NumberSeries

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

    Public Overrides Function LoadByType(type As Model.NumberSeries.NumberSeriesType) As GartaNiaObjectList(Of Model.NumberSeries)
      Dim request As New Provider.Request
      ' The enum is sent as its underlying Integer through CInt rather than as the enum value
      ' itself.
      request.Parameters.Add("type", CInt(type))
      Dim response As Provider.Response = Me.WebServiceProvider.Execute(Job.LoadByTypeNumberSeries, request)
      If response.ServerReturnedNull Then Return Nothing
      Dim numberSeries As New GartaNiaObjectList(Of Model.NumberSeries)
      ' Each series in the parsed list gets Me.Provider.NumberSeries as its provider.
      Return GartaNiaObjectList(Of Model.NumberSeries).FromXmlString(Me.Provider.NumberSeries, response.ToString)
    End Function

    Public Overrides Sub Delete(numberSeriesId As Integer)
      Dim request As New Provider.Request
      request.Parameters.Add("numberSeriesId", numberSeriesId)
      Me.WebServiceProvider.Execute(Job.DeleteNumberSeries, request)
    End Sub

    Public Overrides Function LoadById(numberSeriesId As Integer) As Model.NumberSeries
      Dim request As New Provider.Request
      request.Parameters.Add("numberSeriesId", numberSeriesId)
      Dim response As Provider.Response = Me.WebServiceProvider.Execute(Job.LoadByIdNumberSeries, request)
      If response.ServerReturnedNull Then Return Nothing
      Return Model.NumberSeries.FromXml(Me.Provider, response.ToXmlElement)
    End Function

    ''' <summary>
    ''' The series is serialised with ToXmlString, and the reply text is converted to the resulting
    ''' id. A null reply gives 0.
    ''' </summary>
    Public Overrides Function Save(numberSeries As Model.NumberSeries) As Integer
      Dim request As New Provider.Request
      request.Parameters.Add("numberSeries", numberSeries.ToXmlString)
      Dim response As Provider.Response = Me.WebServiceProvider.Execute(Job.SaveNumberSeries, request)
      If response.ServerReturnedNull Then Return Nothing
      Return CInt(response.ToString)
    End Function

    ''' <summary>
    ''' The series id is sent with the name so the server can weigh the name against that series. A
    ''' null reply returns False.
    ''' </summary>
    Public Overrides Function CheckName(numberSeriesId As Integer, displayName As String) As Boolean
      Dim request As New Provider.Request
      request.Parameters.Add("numberSeriesId", numberSeriesId)
      request.Parameters.Add("displayName", displayName)
      Dim response As Provider.Response = Me.WebServiceProvider.Execute(Job.CheckNameNumberSeries, request)
      If response.ServerReturnedNull Then Return Nothing
      Return CBool(response.ToString)
    End Function

    ''' <summary>
    ''' Works like CheckName but sends the equation text instead of the display name.
    ''' </summary>
    Public Overrides Function CheckNameEquation(numberSeriesId As Integer, equation As String) As Boolean
      Dim request As New Provider.Request
      request.Parameters.Add("numberSeriesId", numberSeriesId)
      request.Parameters.Add("equation", equation)
      Dim response As Provider.Response = Me.WebServiceProvider.Execute(Job.CheckNameEquationNumberSeries, request)
      If response.ServerReturnedNull Then Return Nothing
      Return CBool(response.ToString)
    End Function

    ''' <summary>
    ''' CBool on the reply text decides usage, and a null reply returns False.
    ''' </summary>
    Public Overrides Function IsUse(numberSeriesId As Integer) As Boolean
      Dim request As New Provider.Request
      request.Parameters.Add("numberSeriesId", numberSeriesId)
      Dim response As Provider.Response = Me.WebServiceProvider.Execute(Job.IsUseNumberSeries, request)
      If response.ServerReturnedNull Then Return Nothing
      Return CBool(response.ToString)
    End Function

  End Class
End Namespace
