' Keeps a process-wide cache of the feature ids whose introduction has been shown. The cache is
' loaded from the provider on first access, and NeedShowFeatureAd is then answered from memory.
' MarkFeatureShown writes to the provider's Feature store first and then adds the id to the cache,
' so later checks see it without a reload.
Imports GartaNia.Fundamentals.Model.Feature
Imports System

Namespace Model.Feature

  Public Class Feature

#Region "Methods"

    ''' <summary>
    ''' Shared by all callers and providers. It is filled from whichever provider first reads
    ''' ShownFeatures, and nothing in this class resets it afterwards.
    ''' </summary>
    Private Shared _ShownFeatures As GartaNiaObjectList(Of Integer)

    Public Shared ReadOnly Property ShownFeatures(provider As Provider) As GartaNiaObjectList(Of Integer)
      Get

        If provider Is Nothing Then
          Throw New ArgumentNullException("provider is empty in NotShownFeatures")
        End If

        If _ShownFeatures Is Nothing Then
          _ShownFeatures = LoadShownFeatures(provider)
        End If

        ' When the provider returns Nothing, an empty list is cached instead, so later reads do
        ' not query the provider again.
        If _ShownFeatures Is Nothing Then
          _ShownFeatures = New GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Integer)
        End If

        Return _ShownFeatures

      End Get
    End Property

    Public Shared Sub MarkFeatureShown(provider As Provider, feature As FeatureEnum)

      If provider Is Nothing Then
        Throw New ArgumentNullException("provider is empty in MarkFeatureShown")
      End If

      provider.Feature.MarkFeatureShown(feature)

      ' The FeatureEnum widens to its Integer value for this lookup, and the Contains check keeps
      ' duplicates out of the cache.
      If Not ShownFeatures(provider).Contains(feature) Then
        ShownFeatures(provider).Add(feature)
      End If

    End Sub

    Public Shared Sub MarkFeatureShown(provider As Provider, feature As Integer)

      If provider Is Nothing Then
        Throw New ArgumentNullException("provider is empty in MarkFeatureShown")
      End If

      provider.Feature.MarkFeatureShown(feature)

      If Not ShownFeatures(provider).Contains(feature) Then
        ShownFeatures(provider).Add(feature)
      End If

    End Sub

    Public Shared Function NeedShowFeatureAd(provider As Provider, feature As FeatureEnum) As Boolean

      If provider Is Nothing Then
        Throw New ArgumentNullException("provider is empty in NeedShowFeatureAd")
      End If

      ' Returns True only while the id is absent from the cache, e.g. a feature marked shown
      ' earlier in this process returns False.
      Return Not ShownFeatures(provider).Contains(feature)

    End Function

    Public Shared Function NeedShowFeatureAd(provider As Provider, feature As Integer) As Boolean

      If provider Is Nothing Then
        Throw New ArgumentNullException("provider is empty in NeedShowFeatureAd")
      End If

      Return Not ShownFeatures(provider).Contains(feature)

    End Function

    Public Shared Function LoadShownFeatures(provider As Provider) As GartaNiaObjectList(Of Integer)

      If provider Is Nothing Then
        Throw New ArgumentNullException("provider is empty in LoadNotShownFeatures")
      End If

      Return provider.Feature.LoadShownFeatures()

    End Function

#End Region

  End Class

End Namespace
