' Sends feature-display calls to the web-service provider: it records that a feature was shown,
' asks whether its advert is needed, and loads the shown features as a list of integers. Each call
' builds a Provider.Request and runs Execute with a Feature Job value.
Namespace Model.Providers.Webservice
  Public Class Feature
    Inherits GartaNia.Fundamentals.Model.Providers.Feature

    Public Sub New(ByVal provider As Fundamentals.Model.Providers.WebService.Provider)
      MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' The return relies on an implicit narrowing conversion, which throws InvalidCastException if
    ''' the inherited Provider holds another type.
    ''' </summary>
    Public Overloads ReadOnly Property WebServiceProvider() As Fundamentals.Model.Providers.WebService.Provider
      Get
        Return Provider
      End Get
    End Property

    Public Overrides Sub MarkFeatureShown(feature As Integer)
      Dim request As New Fundamentals.Model.Providers.WebService.Provider.Request
      ' feature arrives here as a plain Integer, while NeedShowFeatureAd converts its enum with
      ' CInt, so both methods send the same numeric form.
      request.Parameters.Add("feature", feature)
      WebServiceProvider.Execute(Job.Feature_MarkFeatureShown, request)
    End Sub

    Public Overrides Function NeedShowFeatureAd(feature As Fundamentals.Model.Feature.FeatureEnum) As Boolean
      Dim request As New Fundamentals.Model.Providers.WebService.Provider.Request
      request.Parameters.Add("feature", CInt(feature))
      Dim response = WebServiceProvider.Execute(Job.Feature_NeedShowFeatureAd, request)
      ' There is no ServerReturnedNull check, and the reply text is converted directly to Boolean.
      Return response.ToString
    End Function

    Public Overrides Function LoadShownFeatures() As GartaNiaObjectList(Of Integer)
      Dim request As New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request
      Dim response = WebServiceProvider.Execute(Job.Feature_LoadShownFeatures, request)
      Dim objectList As New GartaNiaObjectList(Of Integer)
      ' No item provider is passed because the items are plain Integers, and the reply is parsed
      ' without any ServerReturnedNull check.
      Return objectList.FromXmlString(response.ToString)
    End Function

  End Class
End Namespace
