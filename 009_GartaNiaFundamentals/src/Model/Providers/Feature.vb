' Abstract provider that records which features have been shown to the user. It lets a subclass
' mark one as shown, answer whether its ad is still needed, and list shown features as integer
' ids.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers
	Public MustInherit Class Feature
		Inherits ProviderBase(Of Fundamentals.Model.Feature.Feature)

#Region "Public Methods"

		''' <summary>
		''' Takes a plain Integer while NeedShowFeatureAd takes FeatureEnum, so callers convert the
		''' enum value when marking.
		''' </summary>
		Public MustOverride Sub MarkFeatureShown(feature As Integer)
		Public MustOverride Function NeedShowFeatureAd(feature As Fundamentals.Model.Feature.FeatureEnum) As Boolean
		Public MustOverride Function LoadShownFeatures() As GartaNiaObjectList(Of Integer)

#End Region

#Region "Constructor and methods"

		Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub

#End Region

	End Class
End Namespace
