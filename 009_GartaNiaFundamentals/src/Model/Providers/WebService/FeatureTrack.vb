' Sends feature-usage tracking to the web-service provider. Track records one feature, and the
' other three methods test for, delete or load the tracked data for previous weeks. Each call
' builds a Provider.Request and runs Execute with a FeatureTrack Job value.
Namespace Model.Providers.WebService
  Public Class FeatureTrack
    Inherits Fundamentals.Model.Providers.FeatureTrack

    Public Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Casts the inherited Provider to the web-service Provider; CType throws InvalidCastException
    ''' if Provider holds another type.
    ''' </summary>
    Public Overloads ReadOnly Property WebServiceProvider() As Provider
      Get
        Return CType(Provider, Provider)
      End Get
    End Property

    Public Overrides Sub Track(featureId As Model.Feature.FeatureEnum)
      Dim request As New Provider.Request
      ' The enum is sent as its Integer value through CInt.
      request.Parameters.Add("featureId", CInt(featureId))
      WebServiceProvider.Execute(Job.FeatureTrack_Track, request)
    End Sub

    Public Overrides Function ExistPreviousWeeks() As Boolean
      Dim request As New Provider.Request
      Dim response = WebServiceProvider.Execute(Job.FeatureTrack_ExistPreviousWeeks, request)
      ' A null reply becomes False because Nothing converts to False for a Boolean return.
      If response.ServerReturnedNull Then Return Nothing
      Return response.ToString
    End Function

    Public Overrides Sub DeletePreviousWeeks()
      ' The request carries no parameters, so which rows count as previous weeks is not decided in
      ' this code.
      Dim request As New Provider.Request
      WebServiceProvider.Execute(Job.FeatureTrack_DeletePreviousWeeks, request)
    End Sub

    Public Overrides Function LoadPreviousWeeks() As GartaNiaObjectList(Of Fundamentals.Model.FeatureTrack.FeatureTrack)
      Dim request As New Provider.Request
      Dim response = WebServiceProvider.Execute(Job.FeatureTrack_LoadPreviousWeeks, request)
      ' A null reply returns Nothing rather than an empty list.
      If response.ServerReturnedNull Then Return Nothing
      Dim objectList As New GartaNiaObjectList(Of Fundamentals.Model.FeatureTrack.FeatureTrack)
      Return objectList.FromXmlString(Provider.FeatureTrack, response.ToString)
    End Function

  End Class
End Namespace
