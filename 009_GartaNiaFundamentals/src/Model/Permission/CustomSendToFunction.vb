' Function subtype covering only CustomSendTo_View. LoadAllFunctions returns that single function,
' and HasPermission asks the provider's Function store whether a user holds it. Create wraps any
' function id after a provider check.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Permission
Public NotInheritable Class CustomSendToFunction
  Inherits [Function]

#Region "Private declarations"
#End Region

#Region "Constructors"
  Friend Sub New(ByVal provider As Provider, ByVal functionId As Enums.Function)
    MyBase.New(provider, functionId)
    Select Case functionId
      Case Enums.Function.CustomSendTo_View
      Case Else
        ' Do nothing ...
    End Select
  End Sub
#End Region

#Region "Public factory routines"

  ''' <summary>
  ''' Returns a new one-item list on each call. The provider goes unchecked into the constructor.
  ''' </summary>
  Public Shared Function LoadAllFunctions(ByVal provider As Provider) As GartaNiaObjectList(Of [Function])
    Dim functions As New GartaNiaObjectList(Of [Function])
    functions.Add(New CustomSendToFunction(provider, Enums.Function.CustomSendTo_View))
    Return functions
  End Function

  ''' <summary>
  ''' Uses the fixed TableId.Node and record 1, so the answer does not depend on any record the
  ''' caller has in mind.
  ''' </summary>
  Public Shared Function HasPermission(ByVal provider As Provider, ByVal userId As Integer, ByVal functionId As Enums.Function) As Boolean
    If (provider Is Nothing) Then Throw New ArgumentNullException("provider")
    Return provider.Function.HasPermission(userId, functionId, TableId.Node, 1)
  End Function

  Public Shared Function Create(ByVal provider As Provider, ByVal functionId As Enums.Function) As CustomSendToFunction
    If provider Is Nothing Then Throw New ArgumentNullException("provider")
    Return New CustomSendToFunction(provider, functionId)
  End Function

#End Region

End Class
End Namespace
