' Reads encryption contracts from the web service, or from the shared offline provider when
' CacheExists is true. LoadAll fetches the whole list. LoadById searches that list first and sends
' its own LoadById job only when the id is missing from it.
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Providers.WebService

Public Class EncryptContract
  Inherits Providers.EncryptContract

  Public Sub New(provider As Provider)
    MyBase.New(provider)
  End Sub

#Region "Generic"

  Public ReadOnly Property WebServiceProvider() As Provider
    Get
      ' Casts the base Provider to the web service Provider; the cast throws InvalidCastException
      ' if another provider kind was given.
      Return CType(Provider, Provider)
    End Get
  End Property

#End Region

  Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.EncryptContract)
    If CacheExists() Then Return SharedOfflineProvider.EncryptContract.LoadAll()

    Dim request As Provider.Request = New Provider.Request()
    Dim resp As Provider.Response = WebServiceProvider.Execute(Enums.Job.EncryptContract_LoadAll, request)

    If resp.ServerReturnedNull Then
      ' A null reply gives an empty list rather than Nothing, so callers can loop over the result
      ' without a null check.
      Return New GartaNiaObjectList(Of Model.EncryptContract)
    End If

    Dim resultList = New GartaNiaObjectList(Of Model.EncryptContract)()
    Return GartaNiaObjectList(Of Model.EncryptContract).FromXmlString(Provider.EncryptContract, resp.ToString())
  End Function

  Public Overrides Function LoadById(encryptContractId As Integer) As Model.EncryptContract
    If CacheExists() Then Return SharedOfflineProvider.EncryptContract.LoadById(encryptContractId)

    ' For example, if id 7 is in the list it is returned with no further call. If it is missing, a
    ' second request carries encryptContractId 7.
    Dim allExisting = LoadAll()
    If allExisting IsNot Nothing AndAlso allExisting.Count > 0 Then
      For Each _encryptContract As Model.EncryptContract In allExisting
        If _encryptContract.EncryptContractId = encryptContractId Then
          Return _encryptContract
        End If
      Next
    End If

    Dim request As Provider.Request = New Provider.Request()
    request.Parameters.Add("encryptContractId", encryptContractId)
    Dim resp As Provider.Response = WebServiceProvider.Execute(Enums.Job.EncryptContract_LoadById, request)

    If resp.ServerReturnedNull Then
      Return Nothing
    End If

    ' The contract is rebuilt from the reply's XML element with this instance's Provider.
    Return Model.EncryptContract.FromXml(Provider, resp.ToXmlElement())
  End Function

End Class


End Namespace
