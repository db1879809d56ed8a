' Describes the functions that can be granted on project types. LoadAllFunctions lists the
' ProjectType_View function, Create builds a single entry, and HasPermission asks the provider
' whether a user holds a function on the project type table.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Permission
  Public NotInheritable Class ProjectTypeFunction
    Inherits [Function]

#Region " Constructors "

    Friend Sub New(provider As Provider, functionId As Enums.Function)
      MyBase.New(provider, functionId)

      Select Case functionId
      End Select
    End Sub

#End Region

    ''' <summary>
    ''' Returns a new list on each call with ProjectType_View as its one entry.
    ''' </summary>
    Public Shared Function LoadAllFunctions(provider As Provider) As GartaNiaObjectList(Of [Function])
      Dim functions As New GartaNiaObjectList(Of [Function])
      functions.Add(New ProjectTypeFunction(provider, Enums.Function.ProjectType_View))

      Return functions
    End Function

    Public Shared Function HasPermission(provider As Provider, userId As Integer, functionId As Enums.Function) As Boolean
      If (provider Is Nothing) Then
        Throw New ArgumentNullException("provider")
      End If

      ' Checks against the project type table with a fixed record id of 1, not a specific project
      ' type.
      Return provider.Function.HasPermission(userId, functionId, TableId.ProjectType_TableID, 1)
    End Function

    Public Shared Function Create(provider As Provider, functionId As Enums.Function) As ProjectTypeFunction
      If (provider Is Nothing) Then
        Throw New ArgumentNullException("provider")
      End If

      Return New ProjectTypeFunction(provider, functionId)
    End Function
  End Class
End Namespace
