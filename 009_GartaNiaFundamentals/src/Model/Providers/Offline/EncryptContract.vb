' Serves encrypt contracts for the offline provider from EncryptContract.xml, and falls back to
' the shared online provider when no offline copy exists. LoadById builds on LoadAll and scans its
' result, so both methods make the same choice of source.
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Enums
Imports System.IO

Namespace Model.Providers.Offline

    Public Class EncryptContract
        Inherits Providers.EncryptContract


        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Get current provider
        ''' </summary>
        ''' <value>The provider.</value>
        Private ReadOnly Property OfflineProvider() As Offline.Provider
            Get
                Return CType(Provider, Offline.Provider)
            End Get
        End Property

        Public Overrides ReadOnly Property OfflineStoragePath() As String
            Get
                ' Unlike the other types here, this file sits under OfflineStorage rather than
                ' CacheStorage.
                Return Path.Combine(OfflineProvider.OfflineStorage.FullName, "EncryptContract.xml")
            End Get
        End Property


        Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.EncryptContract)
            If IsOfflineExists() Then
                Dim xmlString = LoadXmlString()
                If Not String.IsNullOrEmpty(xmlString) Then Return GartaNiaObjectList(Of Model.EncryptContract).FromXmlString(OfflineProvider.EncryptContract, xmlString)
            ElseIf SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.EncryptContract.LoadAll()
            End If
            Return Nothing
        End Function

        Public Overrides Function LoadById(ByVal encryptContractId As Integer) As Model.EncryptContract
            ' For an Integer, Nothing means 0, so an id of 0 returns Nothing without loading the
            ' list.
            If encryptContractId = Nothing Then Return Nothing

            Dim encryptContractList = LoadAll()
            If encryptContractList Is Nothing Then Return Nothing
            ' Linear scan; with duplicate ids, the first matching contract in list order wins.
            For Each contract In encryptContractList
                If contract.EncryptContractId = encryptContractId Then Return contract
            Next
            Return Nothing
        End Function

    End Class

End Namespace
