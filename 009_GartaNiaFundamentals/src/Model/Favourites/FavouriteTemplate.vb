' Holds one user's favourite template as a template id, user id and template type. Objects come
' from the Create factories, from XML or from the provider's LoadByUserId, and are saved or
' removed through the provider's FavouriteTemplate store. Instance Save and Delete use the
' Provider held by the base object, while the shared methods take the provider as an argument.
' SaveTemplateItem builds a record for the provider's current user, picks the type from the parent
' node type and saves it at once.
Imports GartaNia.Fundamentals.Enums
Imports System.Xml

Namespace Model.Favourites

  Partial Public Class FavouriteTemplate
    Inherits GartaNiaObject

#Region "Enums"

    ''' <summary>
    ''' The explicit values 1 and 2 are what ToXml writes and FromXml reads back, so changing them
    ''' changes the serialized data.
    ''' </summary>
    Public Enum TemplateTypes
      General = 1
      PhraseLibrary = 2
    End Enum

#End Region

#Region "Properties"

    Public Property UserId As Integer
    Public Property TemplateId As Integer
    Public Property TemplateType As TemplateTypes = TemplateTypes.General

#End Region

#Region "Constructor/Create"

    Friend Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

    Public Shared Function Create(provider As Provider) As FavouriteTemplate
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      Return New FavouriteTemplate(provider)
    End Function

    Public Shared Function Create(provider As Provider, templateId As Integer, userId As Integer) As FavouriteTemplate
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      Return New FavouriteTemplate(provider) With {.TemplateId = templateId, .UserId = userId}
    End Function

#End Region

#Region "Serialization"

    Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement

      'always call the base implementation
      Dim _element As XmlElement = MyBase.ToXml(parentElement)

      'add the property data as attributes of the element.
      SetAttribute(_element, "templateId", TemplateId)
      SetAttribute(_element, "userId", UserId)
      ' The enum is written as its integer value, e.g. PhraseLibrary becomes "2".
      SetAttribute(_element, "templateType", CInt(TemplateType))

      Return _element

    End Function

    ''' <summary>
    ''' Accepts only an element named FavouriteTemplate. The templateType integer is cast back with
    ''' no range check, so an unknown number yields an unnamed enum value.
    ''' </summary>
    Public Shared Shadows Function FromXml(provider As Provider, currentElement As XmlElement) As FavouriteTemplate

      'the element name decides if we can use this XMLelement to initialize this object instance.
      If Not currentElement.Name = GetType(FavouriteTemplate).Name Then
        Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(FavouriteTemplate).Name, currentElement.Name))
      End If

      Return New FavouriteTemplate(provider) With {
        .TemplateId = GetInteger(currentElement, "templateId"),
        .UserId = GetInteger(currentElement, "userId"),
        .TemplateType = CType(GetInteger(currentElement, "templateType"), TemplateTypes)
      }

    End Function

#End Region

#Region "Business Logic"

#Region "Public Methods"

    Public Overrides Sub Reload()
      'Not implemented
    End Sub

    Public Shared Function LoadByUserId(provider As Provider, userId As Integer) As GartaNiaObjectList(Of FavouriteTemplate)

      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      ' A zero or negative user id returns Nothing rather than an empty list, so callers must test
      ' for Nothing before iterating.
      If userId <= 0 Then
        Return Nothing
      Else
        Return provider.FavouriteTemplate.LoadByUserId(userId)
      End If

    End Function

    Public Sub Save()
      Me.Provider.FavouriteTemplate.Save(Me)
    End Sub

    Public Sub Delete()
      ' Deletion is keyed by the template id and user id pair, not by the object itself.
      Me.Provider.FavouriteTemplate.Delete(Me.TemplateId, Me.UserId)
    End Sub

    Public Shared Sub Delete(provider As Provider, templateId As Integer, userId As Integer)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      provider.FavouriteTemplate.Delete(templateId, userId)
    End Sub

    ''' <summary>
    ''' The user always comes from provider.UserId. PhraseLibrary maps to
    ''' TemplateTypes.PhraseLibrary and every other NodeType maps to General. A Nothing provider
    ''' makes Create throw before anything is saved.
    ''' </summary>
    Public Shared Sub SaveTemplateItem(provider As Provider, templateId As Integer, parentType As NodeType)
      Dim _FavouriteTemplate As FavouriteTemplate = FavouriteTemplate.Create(provider)
      _FavouriteTemplate.UserId = provider.UserId
      _FavouriteTemplate.TemplateId = templateId
      If parentType = NodeType.PhraseLibrary Then
        _FavouriteTemplate.TemplateType = TemplateTypes.PhraseLibrary
      Else
        _FavouriteTemplate.TemplateType = TemplateTypes.General
      End If
      _FavouriteTemplate.Save()
    End Sub

    Public Shared Sub SaveTemplateItem(provider As Provider, templateId As Integer)
      ' Passes 0 as the parent type, so the type saved is General unless NodeType.PhraseLibrary
      ' itself equals 0.
      SaveTemplateItem(provider, templateId, CType(0, NodeType))
    End Sub

#End Region

#End Region

  End Class

End Namespace
