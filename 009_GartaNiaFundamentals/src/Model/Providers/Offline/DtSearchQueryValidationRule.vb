' Supplies dtSearch query validation rules for the offline provider. The rules come from an XML
' file in the cache storage folder, and the shared online provider is used when no offline copy
' exists. OfflineStoragePath names the file, and LoadAll chooses between the cached XML and the
' online provider.
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.Offline

    Public Class DtSearchQueryValidationRule
        Inherits Providers.DtSearchQueryValidationRule

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Get current provider
        ''' </summary>
        ''' <value>The provider.</value>
        Private ReadOnly Property OfflineProvider() As Offline.Provider
            Get
                ' The cast throws InvalidCastException if this object was built with a provider
                ' that is not an Offline.Provider.
                Return CType(Provider, Offline.Provider)
            End Get
        End Property

        Public Overrides ReadOnly Property OfflineStoragePath() As String
            Get
                Return System.IO.Path.Combine(OfflineProvider.CacheStorage.FullName, "dtSearchQueryValidationRule.xml")
            End Get
        End Property

        ''' <summary>
        ''' Load all QueryValidationRules
        ''' </summary>
        ''' <returns></returns>
        Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.DtSearch.DtSearchQueryValidationRule)

            ' When an offline copy exists but its XML is empty, the online branch is skipped and
            ' Nothing is returned.
            If IsOfflineExists() Then
                Dim xmlString = LoadXmlString()
                If Not String.IsNullOrEmpty(xmlString) Then Return GartaNiaObjectList(Of Model.DtSearch.DtSearchQueryValidationRule).FromXmlString(OfflineProvider.DtSearchQueryValidationRule, xmlString)
            ElseIf SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.DtSearchQueryValidationRule.LoadAll()
            End If
            Return Nothing
        End Function

    End Class

End Namespace
