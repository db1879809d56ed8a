' Function subtype for the single automatic-file-creation function. LoadAllFunctions returns a
' one-item list holding Integration_ManageAutomaticFileCreation, and HasPermission asks the
' provider's Function store whether a user holds it. Create builds an instance for any function id
' after a provider check.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Permission
Public NotInheritable Class AutomaticFileCreationFunction
  Inherits [Function]

#Region "Private declarations"
#End Region

#Region "Constructors"
  Friend Sub New(ByVal provider As Provider, ByVal functionId As Enums.Function)
    MyBase.New(provider, functionId)
    Select Case functionId
      Case Enums.Function.Integration_ManageAutomaticFileCreation
      Case Else
        ' Do nothing ...
    End Select
  End Sub
#End Region

  ''' <summary>
  ''' Builds a new one-element list on each call. The provider is not checked; it is only handed to
  ''' the constructor.
  ''' </summary>
  Public Shared Function LoadAllFunctions(ByVal provider As Provider) As GartaNiaObjectList(Of [Function])
    Dim functions As New GartaNiaObjectList(Of [Function])
    functions.Add(New AutomaticFileCreationFunction(provider, Enums.Function.Integration_ManageAutomaticFileCreation))
    Return functions
  End Function

  ''' <summary>
  ''' Always checks against TableId.Node with record 1, whichever function id is passed, and throws
  ''' ArgumentNullException on a Nothing provider.
  ''' </summary>
  Public Shared Function HasPermission(ByVal provider As Provider, ByVal userId As Integer, ByVal functionId As Enums.Function) As Boolean
    If (provider Is Nothing) Then Throw New ArgumentNullException("provider")
    Return provider.Function.HasPermission(userId, functionId, TableId.Node, 1)
  End Function

#Region "Public factory routines"
  Public Shared Function Create(ByVal provider As Provider, ByVal functionId As Enums.Function) As AutomaticFileCreationFunction
    If provider Is Nothing Then Throw New ArgumentNullException("provider")
    Return New AutomaticFileCreationFunction(provider, functionId)
  End Function

#End Region

End Class
End Namespace
