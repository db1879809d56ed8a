' Role subtype whose RoleType is ExtendedOverwrite. Its only factory is Create, which rejects a
' Nothing provider before calling the Friend constructor.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Permission
Public NotInheritable Class ExtendedOverwriteRole
  Inherits Role

#Region "Private declarations"
#End Region

#Region "Constructors"
  Friend Sub New(ByVal provider As Provider)
    MyBase.New(provider)
  End Sub
#End Region

#Region "Public factory routines"
  Public Shared Function Create(ByVal provider As Provider) As ExtendedOverwriteRole
    If provider Is Nothing Then Throw New ArgumentNullException("provider")
    Return New ExtendedOverwriteRole(provider)
  End Function

#End Region

  Public Overrides ReadOnly Property RoleType() As RoleType
    Get
      ' Qualified as Enums.RoleType; this is the same enum the other role classes reach through
      ' the Imports line.
      Return Enums.RoleType.ExtendedOverwrite
    End Get
  End Property

End Class
End Namespace
