' Represents one exclusion pattern with its id, carried to and from XML and loaded in bulk through
' Provider.OutlookExclusion. The constructor is private, so Create and FromXml are the only ways
' this class offers to make an instance.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Interfaces
Imports System.Xml

Namespace Model.Outlook
Public Class OutlookExclusion
    Inherits GartaNiaObject

    Public Property OutlookExclusionId As Integer
    ''' <summary>
    ''' Defaults to an empty string instead of Nothing, so a newly created exclusion already has a
    ''' usable pattern.
    ''' </summary>
    Public Property Pattern As String = ""

    Private Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

    Public Shared Function Create(ByVal provider As Provider) As OutlookExclusion
        Return New OutlookExclusion(provider)
    End Function

    Public Overrides Function ToXml(ByVal parentElement As XmlElement) As XmlElement
        Dim currentElement = MyBase.ToXml(parentElement)
        SetAttribute(currentElement, "outlookExclusionId", OutlookExclusionId)
        SetAttribute(currentElement, "pattern", Pattern)

        Return currentElement
    End Function

    Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As XmlElement) As OutlookExclusion
        ' Only an element named OutlookExclusion is accepted, and both attributes are read
        ' unconditionally.
        If currentElement.Name <> GetType(OutlookExclusion).Name Then Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.",
                                                                                                                  GetType(OutlookExclusion).Name,
                                                                                                                  currentElement.Name))
        Return New OutlookExclusion(provider) With {.OutlookExclusionId = SerializableObject.GetInteger(currentElement, "outlookExclusionId"),
                                                    .Pattern = SerializableObject.GetString(currentElement, "pattern")}
    End Function

    ''' <summary>
    ''' Provider is not checked for Nothing, so passing Nothing raises a NullReferenceException
    ''' rather than an ArgumentNullException.
    ''' </summary>
    Public Shared Function LoadAll(ByVal provider As Provider) As GartaNiaObjectList(Of OutlookExclusion)
        Return provider.OutlookExclusion.LoadAll
    End Function

    ''' <summary>
    ''' Empty override; the object is never refreshed from storage.
    ''' </summary>
    Public Overrides Sub Reload()
    End Sub

End Class
End Namespace
