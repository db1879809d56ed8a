' Holds a folder node under a parent of a given NodeType, with its display, permission and sorting
' settings, and hands every persistence call to Provider.FileTypeFolder. Shared members check the
' provider and the id, then delegate. Instance members use the Provider from the base class and
' this object's own ids. ToXml and FromXml turn the object into an XML element of attributes and
' back. Six attributes are read without a presence check; the rest are read only when present, so
' absent ones keep their initial values. FileTypeId starts at 0 and is written to XML only when
' positive.
Imports GartaNia.Fundamentals.Enums
Imports System.Xml

Namespace Model
  Public Class FileTypeFolder
    Inherits GartaNiaObject

    Friend Sub New(ByVal provider As Provider)
      MyBase.New(provider)
      ' Zero means no file type: ToXml leaves the fileTypeId attribute out for it, and FromXml
      ' leaves this 0 when that attribute is missing.
      FileTypeId = 0
    End Sub

    ''' <summary>
    ''' Public factory for a new, empty folder; it rejects a null provider, which the Friend
    ''' constructor itself does not check.
    ''' </summary>
    Public Shared Function Create(provider As Provider) As FileTypeFolder
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      Dim ret As New FileTypeFolder(provider)
      Return ret
    End Function

    Public Property FileTypeFolderId() As Integer
    Public Property ParentId() As Integer
    Public Property ParentType() As NodeType
    ''' <summary>
    ''' NameMaxLength and DescriptionMaxLength are not checked anywhere in this class.
    ''' </summary>
    Public Const NameMaxLength As Integer = 255
    Public Property Name() As String
    Public Property Type() As NodeType
    Public Const DescriptionMaxLength As Integer = 255
    Public Property Description() As String
    Public Property ColumnView() As Integer
    Public Property HasChildDocuments As Boolean
    Public Property PermissionInheritance As PermissionInheritanceEnum
    Public Property ActionWithExistingPermissions As ActionWithExistingPermissionsEnum
    Public Property AutomaticDiscardingCodeId As Integer
    ''' <summary>
    ''' These defaults survive FromXml when the sortProperty or sortDirection attribute is absent.
    ''' </summary>
    Public Property SortProperty As String = "DisplayName"
    Public Property SortDirection As ComponentModel.ListSortDirection = ComponentModel.ListSortDirection.Ascending
    Public Property FileTypeId As Integer

    Public Overrides Sub Reload()
    End Sub

    ''' <summary>
    ''' Returns the provider's integer result; the three trailing arguments are fixed at False, 0
    ''' and 0 for this call.
    ''' </summary>
    Public Function Save() As Integer
      Return Provider.FileTypeFolder.Save(Me, False, 0, 0)
    End Function

    Public Sub Delete()
      Provider.FileTypeFolder.Delete(FileTypeFolderId, FileTypeId)
    End Sub

    ''' <summary>
    ''' VB converts the Integer condition to Boolean, so an id of 0 skips both the provider and its
    ''' null check, while any nonzero id, even a negative one, is sent on. The function returns
    ''' Nothing in every case.
    ''' </summary>
    Public Shared Function Delete(ByVal provider As Provider, ByVal fileTypeFolderId As Integer, fileTypeId As Integer) As FileTypeFolder
      If fileTypeFolderId Then
        If provider Is Nothing Then
          Throw New ArgumentNullException("provider")
        End If

        provider.FileTypeFolder.Delete(fileTypeFolderId, fileTypeId)
      End If

      Return Nothing
    End Function

    Public Function InUse() As Boolean
      Return Provider.FileTypeFolder.InUse(FileTypeFolderId)
    End Function

    Public Shared Function InUse(ByVal provider As Provider, ByVal fileTypeFolderId As Integer) As Boolean
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      Return provider.FileTypeFolder.InUse(fileTypeFolderId)
    End Function

    ''' <summary>
    ''' Example: id 0 gives Nothing without touching the provider; id -3 passes the nonzero test,
    ''' then throws ArgumentOutOfRangeException; id 7 is loaded by the provider.
    ''' </summary>
    Public Shared Function LoadById(provider As Provider, fileTypeFolderId As Integer) As FileTypeFolder
      If fileTypeFolderId Then
        If provider Is Nothing Then
          Throw New ArgumentNullException("provider")
        End If

        If fileTypeFolderId <= 0 Then
          Throw New ArgumentOutOfRangeException("FileTypeId", fileTypeFolderId, "The parameter have a value above 0")
        End If
        Return provider.FileTypeFolder.LoadById(fileTypeFolderId)
      Else
        Return Nothing
      End If
    End Function

    ''' <summary>
    ''' Follows the same pattern as LoadById: parentId 0 returns Nothing, a negative one throws, and
    ''' a positive one asks the provider for the folders under that parent and type.
    ''' </summary>
    Public Shared Function LoadByParentId(provider As Provider, parentId As Integer, parentType As NodeType) As GartaNiaObjectList(Of FileTypeFolder)
      If parentId Then
        If provider Is Nothing Then
          Throw New ArgumentNullException("provider")
        End If

        If parentId <= 0 Then
          Throw New ArgumentOutOfRangeException("parentId", parentId, "The parameter have a value above 0")
        End If
        Return provider.FileTypeFolder.LoadByParentId(parentId, parentType)
      Else
        Return Nothing
      End If
    End Function

    ''' <summary>
    ''' Values are stored as integers in the permissionInheritance XML attribute, so renumbering
    ''' them changes how saved XML reads back.
    ''' </summary>
    Public Enum PermissionInheritanceEnum
      NotDefined = 0
      Inherit = 1
      Deactivate = 2
    End Enum

    ''' <summary>
    ''' Stored as integers in the actionWithExistingPermissions attribute; 0 is the value a folder
    ''' has until one is set or read.
    ''' </summary>
    Public Enum ActionWithExistingPermissionsEnum
      DoNothing = 0
      DisableExisting = 1
      RemoveExisting = 2
    End Enum

    ''' <summary>
    ''' The provider returns a string, and only the part before the first ChrW(1) is used. VB
    ''' converts that part to Boolean, so text that is neither a Boolean nor a number throws.
    ''' candidateName goes by reference to the provider.
    ''' </summary>
    Public Function CheckName(name As String, copyPrompt As String, ByRef candidateName As String) As Boolean
      If Provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      Return Provider.FileTypeFolder.CheckName(Me, name, copyPrompt, candidateName).Split(ChrW(1))(0)
    End Function

    Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
      Dim currentElement As XmlElement = MyBase.ToXml(parentElement)

      SetAttribute(currentElement, "fileTypeFolderId", FileTypeFolderId)
      SetAttribute(currentElement, "parentId", ParentId)
      SetAttribute(currentElement, "parentType", ParentType)
      SetAttribute(currentElement, "name", Name)
      ' Description and ColumnView are written from their auto-property backing fields, which hold
      ' the same values as the properties.
      SetAttribute(currentElement, "description", _Description)
      SetAttribute(currentElement, "type", Type)
      SetAttribute(currentElement, "columnView", _ColumnView)
      SetAttribute(currentElement, "hasChildDocuments", HasChildDocuments)
      SetAttribute(currentElement, "permissionInheritance", PermissionInheritance)
      SetAttribute(currentElement, "actionWithExistingPermissions", ActionWithExistingPermissions)
      SetAttribute(currentElement, "automaticDiscardingCodeId", AutomaticDiscardingCodeId)
      SetAttribute(currentElement, "sortProperty", SortProperty)
      SetAttribute(currentElement, "sortDirection", SortDirection)
      ' Left out for 0 or less, so that FromXml keeps the constructor's 0.
      If FileTypeId > 0 Then
        SetAttribute(currentElement, "fileTypeId", FileTypeId)
      End If
      Return currentElement
    End Function

    ''' <summary>
    ''' Shadows hides the base FromXml, so this version runs only when called through this type. The
    ''' element name must equal the class name exactly, or an ArgumentException is thrown.
    ''' </summary>
    Public Shared Shadows Function FromXml(ByVal provider As Provider, currentElement As XmlElement) As FileTypeFolder
      If (currentElement.Name <> GetType(FileTypeFolder).Name) Then
        Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(FileTypeFolder).Name, currentElement.Name))
      End If

      Dim ret As New FileTypeFolder(provider)
      ' These six attributes are read without a presence check. The ones from columnView down are
      ' read only when present; otherwise the property keeps its initial value.
      ret.FileTypeFolderId = SerializableObject.GetInteger(currentElement, "fileTypeFolderId")
      ret.ParentId = SerializableObject.GetInteger(currentElement, "parentId")
      ' Integers go into the enum properties by implicit conversion with no range check, so an
      ' unknown number is kept as it is.
      ret.ParentType = SerializableObject.GetInteger(currentElement, "parentType")
      ret.Description = SerializableObject.GetString(currentElement, "description")
      ret.Name = SerializableObject.GetString(currentElement, "name")
      ret.Type = SerializableObject.GetInteger(currentElement, "type")
      If currentElement.Attributes("columnView") IsNot Nothing Then
        ret.ColumnView = SerializableObject.GetInteger(currentElement, "columnView")
      End If
      If currentElement.Attributes("hasChildDocuments") IsNot Nothing Then
        ret.HasChildDocuments = SerializableObject.GetBoolean(currentElement, "hasChildDocuments")
      End If
      If currentElement.Attributes("permissionInheritance") IsNot Nothing Then
        ret.PermissionInheritance = SerializableObject.GetInteger(currentElement, "permissionInheritance")
      End If
      If currentElement.Attributes("actionWithExistingPermissions") IsNot Nothing Then
        ret.ActionWithExistingPermissions = SerializableObject.GetInteger(currentElement, "actionWithExistingPermissions")
      End If
      If currentElement.Attributes("automaticDiscardingCodeId") IsNot Nothing Then
        ret.AutomaticDiscardingCodeId = SerializableObject.GetInteger(currentElement, "automaticDiscardingCodeId")
      End If
      If currentElement.Attributes("sortProperty") IsNot Nothing Then
        ret.SortProperty = SerializableObject.GetString(currentElement, "sortProperty")
      End If
      If currentElement.Attributes("sortDirection") IsNot Nothing Then
        ret.SortDirection = SerializableObject.GetInteger(currentElement, "sortDirection")
      End If
      If currentElement.HasAttribute("fileTypeId") Then
        ret.FileTypeId = SerializableObject.GetInteger(currentElement, "fileTypeId")
      End If

      Return ret
    End Function
  End Class
End Namespace
