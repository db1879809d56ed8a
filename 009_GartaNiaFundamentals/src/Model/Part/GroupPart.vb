' Represents a user group as a part, created through Create with a required provider. The Group
' object is fetched from the provider by the inherited PartRecordId on first read and then cached.
' Image is not stored but is derived on every read from Disabled, Local and SynchronizeSource.
Option Strict On
Option Explicit On
Option Infer On

Imports GartaNia.Fundamentals.Model.Users

Namespace Model.Part

  Public Class GroupPart
    Inherits Part

    Private _Disabled As Boolean
    Private _Local As Users.Group.GroupTypes

    Private _Group As Group

    Friend Sub New(ByVal provider As GartaNia.Fundamentals.Model.Provider)
      MyBase.New(provider)
    End Sub

#Region "Create methods"

    Public Shared Function Create(ByVal provider As Model.Provider) As GroupPart
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      Dim item As New GroupPart(provider)
      Return item
    End Function

#End Region

    Public Overrides Sub Reload()
      Throw New NotImplementedException()
    End Sub

#Region "Properties"

    Public Property Disabled As Boolean
      Get
        Return _Disabled
      End Get
      Set(ByVal value As Boolean)
        _Disabled = value
      End Set
    End Property

    Public Property Local As Users.Group.GroupTypes
      Get
        Return _Local
      End Get
      Set(ByVal value As Users.Group.GroupTypes)
        _Local = value
      End Set
    End Property

    Public ReadOnly Property Image As GartaNia.Fundamentals.Enums.Images
      Get
        ' Recomputed on each read, so changing any of the three properties changes the image at
        ' once.
        Return Users.Group.Image(Disabled, Local, SynchronizeSource)
      End Get
    End Property

    Public Property Group As Group
      Get
        ' A Nothing result from the loader is not cached, so each read retries; assigning a group
        ' beforehand skips the load entirely.
        If _Group Is Nothing Then
          _Group = Me.Provider.Group.LoadById(PartRecordId)
        End If
        Return _Group
      End Get
      Set(ByVal value As Group)
        _Group = value
      End Set
    End Property

    Public Property SynchronizeSource As GartaNia.Fundamentals.Enums.SynchronizeSource

#End Region

  End Class

End Namespace
