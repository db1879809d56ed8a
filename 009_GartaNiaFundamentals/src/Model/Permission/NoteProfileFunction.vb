' Sealed Function subtype for note-profile permissions, of which LoadAllFunctions lists only
' NoteProfile_View. Create builds an instance for any id after checking the provider.
' HasPermission leaves the check to provider.Function with the same fixed arguments the
' metaform-field functions use.
Imports GartaNia.Fundamentals.Enums
Namespace Model.Permission

  Public NotInheritable Class NoteProfileFunction
    Inherits [Function]

#Region " Constructors (Private)"

    Friend Sub New(ByVal provider As Provider, ByVal functionId As Enums.Function)

      MyBase.New(provider, functionId)
      Select Case functionId
      End Select

    End Sub

#End Region

#Region " Constructors (Public)"

    Public Overloads Shared Function LoadAllFunctions(ByVal provider As Provider) As GartaNiaObjectList(Of [Function])
      Dim newFunctions As GartaNiaObjectList(Of [Function]) = New GartaNiaObjectList(Of [Function])

      ' The returned list holds exactly one function, and a new instance is made on each call.
      newFunctions.Add(New NoteProfileFunction(provider, Enums.Function.NoteProfile_View))
      Return newFunctions
    End Function

    Public Shared Shadows Function HasPermission(ByVal provider As Provider, ByVal userId As Integer, ByVal functionId As Enums.Function) As Boolean
      If provider Is Nothing Then Throw New ArgumentNullException("provider")

      ' TableId.Role and 1 are fixed here; only the user and function ids vary between calls.
      Return provider.Function.HasPermission(userId, functionId, Enums.TableId.Role, 1)
    End Function

    Public Overloads Shared Function Create(ByVal provider As Provider, ByVal functionId As Enums.Function) As NoteProfileFunction
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return New NoteProfileFunction(provider, functionId)
    End Function

#End Region

  End Class

End Namespace
