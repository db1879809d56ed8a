' Holds a template document attached to a parent of a given NodeType and linked to a stored
' document by DocumentId. Every load, save, delete and existence check goes to
' Provider.FileTypeTemplateDocument. Shared members check the provider and, where an id is given,
' treat 0 as nothing to do. Instance Save and Delete use this object's own ids. ToXml and FromXml
' map the properties to XML attributes, writing FileTypeId only when it is positive.
Imports GartaNia.Fundamentals.Enums
Imports System.Xml

Namespace Model
  Public Class FileTypeTemplateDocument
    Inherits GartaNiaObject

    Friend Sub New(ByVal provider As GartaNia.Fundamentals.Model.Provider)
      MyBase.New(provider)
      ' 0 is the no-file-type value that ToXml leaves out and that FromXml keeps when the
      ' attribute is absent.
      FileTypeId = 0
    End Sub

    Public Shared Function Create(provider As Provider) As FileTypeTemplateDocument
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      Dim ret As New FileTypeTemplateDocument(provider)
      Return ret
    End Function

    Public Property FileTypeTemplateDocumentId() As Integer
    Public Property DocumentId() As Integer
    Public Property ParentId() As Integer
    Public Property ParentType() As NodeType
    Public Const NameMaxLength As Integer = 255
    Public Property Name() As String
    ''' <summary>
    ''' Extension is neither written by ToXml nor read by FromXml, so it is Nothing after an XML
    ''' round trip.
    ''' </summary>
    Public Property Extension() As String
    Public Property IsPublished As Boolean = False
    Public Property FileTypeId As Integer

    Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
      Dim currentElement As XmlElement = MyBase.ToXml(parentElement)

      SetAttribute(currentElement, "fileTypeTemplateDocumentId", FileTypeTemplateDocumentId)
      SetAttribute(currentElement, "documentId", DocumentId)
      SetAttribute(currentElement, "parentId", ParentId)
      SetAttribute(currentElement, "parentType", ParentType)
      SetAttribute(currentElement, "name", Name)
      SetAttribute(currentElement, "isPublished", IsPublished)
      If FileTypeId > 0 Then
        SetAttribute(currentElement, "fileTypeId", FileTypeId)
      End If

      Return currentElement
    End Function

    Public Shared Shadows Function FromXml(ByVal provider As Provider, currentElement As XmlElement) As FileTypeTemplateDocument
      If (currentElement.Name <> GetType(FileTypeTemplateDocument).Name) Then
        Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(FileTypeTemplateDocument).Name, currentElement.Name))
      End If

      ' All six attributes in this initializer are read without a presence check; only fileTypeId,
      ' below, is optional.
      Dim ret As New FileTypeTemplateDocument(provider) With {
          .FileTypeTemplateDocumentId = SerializableObject.GetInteger(currentElement, "fileTypeTemplateDocumentId"),
          .DocumentId = SerializableObject.GetInteger(currentElement, "documentId"),
          .ParentId = SerializableObject.GetInteger(currentElement, "parentId"),
          .ParentType = SerializableObject.GetInteger(currentElement, "parentType"),
          .Name = SerializableObject.GetString(currentElement, "name"),
          .IsPublished = SerializableObject.GetBoolean(currentElement, "isPublished")
      }
      If currentElement.HasAttribute("fileTypeId") Then
        ret.FileTypeId = SerializableObject.GetInteger(currentElement, "fileTypeId")
      End If
      Return ret
    End Function

    ''' <summary>
    ''' Both arguments go to the provider unchanged along with this object, and the provider's
    ''' integer result is returned.
    ''' </summary>
    Public Function Save(ByVal isCopyFromFileType As Boolean, fileTypeIdAsSourceOfCopy As Integer) As Integer
      Return Provider.FileTypeTemplateDocument.Save(Me, isCopyFromFileType, fileTypeIdAsSourceOfCopy)
    End Function

    Public Sub Delete()
      Provider.FileTypeTemplateDocument.Delete(FileTypeTemplateDocumentId, FileTypeId)
    End Sub

    ''' <summary>
    ''' An id of 0 converts to False, so nothing is deleted and the provider is not checked; the
    ''' function returns Nothing in every case.
    ''' </summary>
    Public Shared Function Delete(ByVal provider As Provider, ByVal fileTypeTemplateDocumentId As Integer, fileTypeId As Integer) As FileTypeTemplateDocument
      If fileTypeTemplateDocumentId Then
        If provider Is Nothing Then
          Throw New ArgumentNullException("provider")
        End If

        provider.FileTypeTemplateDocument.Delete(fileTypeTemplateDocumentId, fileTypeId)
      End If

      Return Nothing
    End Function

    ''' <summary>
    ''' parentId 0 returns Nothing, a negative one throws ArgumentOutOfRangeException, and a
    ''' positive one lists the template documents under that parent and type.
    ''' </summary>
    Public Shared Function LoadByParent(provider As Provider, parentId As Integer, parentType As NodeType) As GartaNiaObjectList(Of FileTypeTemplateDocument)
      If parentId Then
        If provider Is Nothing Then
          Throw New ArgumentNullException("provider")
        End If

        If parentId <= 0 Then
          Throw New ArgumentOutOfRangeException("parentId", parentId, "The parameter have a value above 0")
        End If
        Return provider.FileTypeTemplateDocument.LoadByParent(parentId, parentType)
      Else
        Return Nothing
      End If
    End Function

    ''' <summary>
    ''' Checks if FileTypeTemplateDocument exists 
    ''' </summary>    
    ''' <returns>True if the FileTypeTemplateDocument exists</returns>
    Public Shared Function FileTypeTemplateDocumentExists(ByVal provider As Provider, ByVal parentId As Integer, ByVal parentType As NodeType, documentId As Integer) As Boolean
      ' Only the provider is checked; parentId, parentType and documentId go to the provider as
      ' given.
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      Return provider.FileTypeTemplateDocument.FileTypeTemplateDocumentExists(parentId, parentType, documentId)
    End Function


    ''' <summary>
    ''' Example: 0 returns Nothing without using the provider, -1 throws, and 12 is loaded by the
    ''' provider.
    ''' </summary>
    Public Shared Function LoadById(provider As Provider, fileTypeTemplateDocumentId As Integer) As FileTypeTemplateDocument
      If fileTypeTemplateDocumentId Then
        If provider Is Nothing Then
          Throw New ArgumentNullException("provider")
        End If

        If fileTypeTemplateDocumentId <= 0 Then
          Throw New ArgumentOutOfRangeException("FileTypeId", fileTypeTemplateDocumentId, "The parameter have a value above 0")
        End If

        Return provider.FileTypeTemplateDocument.LoadById(fileTypeTemplateDocumentId)
      End If

      Return Nothing
    End Function

    ''' <summary>
    ''' Empty override, so Reload leaves every property as it is.
    ''' </summary>
    Public Overrides Sub Reload()
    End Sub
  End Class
End Namespace
