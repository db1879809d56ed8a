' Defines the role kind used for reports: RoleType reports Report, Create builds an empty one
' after checking the provider, and LoadAll returns every report role from the provider.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Permission
  Public NotInheritable Class ReportRole
    Inherits Role

#Region " Constructors "

    Friend Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

#End Region

    Public Overrides ReadOnly Property RoleType As GartaNia.Fundamentals.Enums.RoleType
      Get
        Return GartaNia.Fundamentals.Enums.RoleType.Report
      End Get
    End Property

    ''' <summary>
    ''' Reads provider.Role directly without checking provider first, unlike Create below.
    ''' </summary>
    Public Shared Function LoadAll(provider As Provider) As GartaNiaObjectList(Of ReportRole)
      Return provider.Role.LoadAllReportRoles
    End Function

    Public Shared Function Create(provider As Provider) As ReportRole
      If (provider Is Nothing) Then
        Throw New ArgumentNullException("provider")
      End If

      Return New ReportRole(provider)
    End Function

  End Class
End Namespace
