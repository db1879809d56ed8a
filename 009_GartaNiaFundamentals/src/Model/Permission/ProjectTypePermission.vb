' Defines the abstract permission on one project type, kept as an id together with a FileType
' object that is loaded lazily. It also carries an Allowed flag that subclasses inherit.
Namespace Model.Permission
  Public MustInherit Class ProjectTypePermission
    Inherits Permission

#Region " Constructors "

    Friend Sub New(provider As Provider, roleId As Integer, projectTypeId As Integer)
      MyBase.new(provider, roleId)

      _ProjectTypeId = projectTypeId
    End Sub

    ''' <summary>
    ''' Keeps only the FileTypeId of the given object, so the first read of ProjectType loads it
    ''' again by id.
    ''' </summary>
    Friend Sub New(provider As Provider, Role As Role, projectType As FileType)
      MyBase.new(provider, Role)

      _ProjectTypeId = projectType.FileTypeId
    End Sub

#End Region
#Region " Allowed - Boolean "

    Public Property Allowed As Boolean
#End Region
#Region " ProjectTypeId - Integer "

    Private _ProjectTypeId As Integer
    Public Property ProjectTypeId As Integer
      Get
        Return _ProjectTypeId
      End Get
      Friend Set(value As Integer)
        _ProjectTypeId = value
      End Set
    End Property

#End Region
#Region " ProjectType - FileType "

    Private _ProjectType As FileType
    Public Property ProjectType As FileType
      Get
        ' Loads through FileType.LoadById on first read and caches a non-Nothing result.
        If _ProjectType Is Nothing Then
          _ProjectType = FileType.LoadById(Provider, _ProjectTypeId)
        End If
        Return _ProjectType
      End Get
      Set(value As FileType)
        ' Unlike the Role setter, this does not copy the new object's id into ProjectTypeId.
        _ProjectType = value
      End Set
    End Property

#End Region

  End Class
End Namespace
