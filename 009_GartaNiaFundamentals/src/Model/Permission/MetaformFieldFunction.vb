' Sealed Function subtype covering the two metaform-field permissions, view and edit.
' LoadAllFunctions builds a fresh list with one instance per id, and Create builds a single
' instance for any id. HasPermission asks provider.Function whether a user holds a given function.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Permission

  Public NotInheritable Class MetaformFieldFunction
    Inherits [Function]

#Region " Constructors"

    Friend Sub New(ByVal provider As Provider, ByVal functionId As GartaNia.Fundamentals.Enums.Function)
      MyBase.New(provider, functionId)
      Select Case functionId
        Case GartaNia.Fundamentals.Enums.Function.MeatformField_ViewField

        Case GartaNia.Fundamentals.Enums.Function.MeatformField_EditField

      End Select

    End Sub

    ''' <summary>
    ''' Accepts any Enums.Function value; the id is not limited to the two metaform-field ids.
    ''' </summary>
    Public Overloads Shared Function Create(ByVal provider As Provider, ByVal functionId As GartaNia.Fundamentals.Enums.Function) As MetaformFieldFunction
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return New MetaformFieldFunction(provider, functionId)
    End Function
#End Region

#Region " Class Methods"

    Public Overloads Shared Function LoadAllFunctions(ByVal provider As Provider) As GartaNiaObjectList(Of [Function])
      ' A new list with new instances is built on every call.
      Dim newFunctions As GartaNiaObjectList(Of [Function]) = New GartaNiaObjectList(Of [Function])

      newFunctions.Add(New MetaformFieldFunction(provider, Enums.Function.MeatformField_ViewField))
      newFunctions.Add(New MetaformFieldFunction(provider, Enums.Function.MeatformField_EditField))
      Return newFunctions
    End Function

    Public Shared Shadows Function HasPermission(ByVal provider As Provider, ByVal userId As Integer, ByVal functionId As Enums.Function) As Boolean
      If provider Is Nothing Then Throw New ArgumentNullException("provider")

      ' Always passes TableId.Role and the constant 1 alongside the user and function ids; the
      ' decision itself is made by provider.Function.
      Return provider.Function.HasPermission(userId, functionId, Enums.TableId.Role, 1)
    End Function
#End Region

  End Class

End Namespace
