' Abstract provider for feature usage tracking. Subclasses record a use and check for, load and
' delete entries from previous weeks. They also transfer a tracking entry, addressed either by
' customer name and database name or by installation id. Its constructor is Friend, so subclasses
' must live in the same assembly.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.FeatureTrack
Imports GartaNia.Fundamentals.Model.Providers
Imports System.Xml

Namespace Model.Providers
	Public MustInherit Class FeatureTrack
		Inherits ProviderBase(Of Fundamentals.Model.FeatureTrack.FeatureTrack)

#Region "Public Methods"

		Public MustOverride Sub Track(featureId As Fundamentals.Model.Feature.FeatureEnum)
		Public MustOverride Function ExistPreviousWeeks() As Boolean
		Public MustOverride Sub DeletePreviousWeeks()
		Public MustOverride Function LoadPreviousWeeks() As GartaNiaObjectList(Of Fundamentals.Model.FeatureTrack.FeatureTrack)


#Region "Transfer"

		''' <summary>
		''' The database name arrives as a Byte array, not a String, and the implementation decides
		''' how to read it.
		''' </summary>
		Public MustOverride Function TransferFeatureTrack(featureTrack As Fundamentals.Model.FeatureTrack.FeatureTrack, customerName As String, dataBaseName As Byte()) As Boolean
		Public MustOverride Function TransferFeatureTrack(featureTrack As Fundamentals.Model.FeatureTrack.FeatureTrack, installationId As Integer) As Boolean

#End Region

#End Region

#Region "Constructor and methods"

		Friend Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub

		Public Overrides Function FromXml(currentElement As XmlElement) As Fundamentals.Model.FeatureTrack.FeatureTrack
			Return Fundamentals.Model.FeatureTrack.FeatureTrack.FromXml(Me.Provider, currentElement)
		End Function

#End Region

	End Class
End Namespace
