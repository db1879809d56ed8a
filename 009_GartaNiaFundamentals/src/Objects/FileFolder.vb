' Describes a folder in a tree: its ids, name, sort value, guid, image-folder flag, and who
' created and last edited it and when. All of it maps to XML attributes. The local-time properties
' are views over Created and LastEdited rather than stored values, so only the two plain dates
' reach the XML. A dictionary keyed by integer and a binding list hold collections of folders, and
' the list can load itself from an element.
Namespace Objects
<Obsolete("FileFolder class has been obsolete in scope of 3886 task", False)>
Public Class FileFolder
    Inherits TreeElement
#Region "Properties"
    Public Property Created As Date
    ''' <summary>
    ''' Reading converts Created with ToLocalTime, and writing stores the value after
    ''' ToUniversalTime, so both properties share one stored value. In a zone two hours ahead of
    ''' UTC, setting 10:00 local stores 08:00 and reads back as 10:00. A Created whose Kind is
    ''' already Local comes back unchanged from ToLocalTime.
    ''' </summary>
    Public Property Created_LocalTime As Date
        Get
            Return Me.Created.ToLocalTime
        End Get
        Set(value As Date)
            Me.Created = value.ToUniversalTime
        End Set
    End Property
    Public Property CreatedBy As Integer
    Public Property CreatedBy_Name As String
    Public Property CreatedBy_DisplayName As String
    Public Property LastEdited As Date
    ''' <summary>
    ''' Applies the same conversion as Created_LocalTime, to LastEdited.
    ''' </summary>
    Public Property LastEdited_LocalTime As Date
        Get
            Return Me.LastEdited.ToLocalTime
        End Get
        Set(value As Date)
            Me.LastEdited = value.ToUniversalTime
        End Set
    End Property
    Public Property LastEditedBy As Integer
    Public Property LastEditedBy_Name As String
    Public Property LastEditedBy_DisplayName As String

    Public Property Id As Integer
    Public Property FileId As Integer
    Public Property OUId As Integer
    Public Property Name As String
    Public Property Sort As Double
    Public Property Guid As String
    Public Property IsImageFolder As Boolean
#End Region

    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal currentElement As System.Xml.XmlElement)
        MyClass.New()
        Me.FromXml(currentElement)
    End Sub

    ''' <summary>
    ''' The base TreeElement reads its part first. Attribute names are case-sensitive, and
    ''' LastEditedByDisplayName starts with a capital letter both here and in ToXml, so the two must
    ''' change together.
    ''' </summary>
    Public Overrides Sub FromXml(ByVal currentElement As System.Xml.XmlElement)
        MyBase.FromXml(currentElement)

        Me.Id = Me.GetAttributeValueInteger(currentElement, "id")
        Me.FileId = Me.GetAttributeValueInteger(currentElement, "fileId")
        Me.OUId = Me.GetAttributeValueInteger(currentElement, "ouId")
        Me.Name = Me.GetAttributeValue(currentElement, "name")
        Me.Sort = Me.GetAttributeValueDouble(currentElement, "sort")
        Me.Guid = Me.GetAttributeValue(currentElement, "guid")
        Me.Created = Me.GetAttributeValueDate(currentElement, "created")
        Me.CreatedBy = Me.GetAttributeValueInteger(currentElement, "createdBy")
        Me.CreatedBy_Name = Me.GetAttributeValue(currentElement, "createdByName")
        Me.CreatedBy_DisplayName = Me.GetAttributeValue(currentElement, "createdByDisplayName")
        Me.LastEdited = Me.GetAttributeValueDate(currentElement, "lastEdited")
        Me.LastEditedBy = Me.GetAttributeValueInteger(currentElement, "lastEditedBy")
        Me.LastEditedBy_Name = Me.GetAttributeValue(currentElement, "lastEditedByName")
        Me.LastEditedBy_DisplayName = Me.GetAttributeValue(currentElement, "LastEditedByDisplayName")
        Me.IsImageFolder = Me.GetAttributeValueBoolean(currentElement, "isImageFolder")
    End Sub

    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
        Dim currentElement As System.Xml.XmlElement

        currentElement = MyBase.ToXml(parentElement)

        Me.SetAttributeValue(currentElement, "id", Me.Id)
        Me.SetAttributeValue(currentElement, "fileId", Me.FileId)
        Me.SetAttributeValue(currentElement, "ouId", Me.OUId)
        Me.SetAttributeValue(currentElement, "name", Me.Name)
        Me.SetAttributeValue(currentElement, "sort", Me.Sort)
        Me.SetAttributeValue(currentElement, "guid", Me.Guid)
        Me.SetAttributeValue(currentElement, "created", Me.Created)
        Me.SetAttributeValue(currentElement, "createdBy", Me.CreatedBy)
        Me.SetAttributeValue(currentElement, "createdByName", Me.CreatedBy_Name)
        Me.SetAttributeValue(currentElement, "createdByDisplayName", Me.CreatedBy_DisplayName)
        Me.SetAttributeValue(currentElement, "lastEdited", Me.LastEdited)
        Me.SetAttributeValue(currentElement, "lastEditedBy", Me.LastEditedBy)
        Me.SetAttributeValue(currentElement, "lastEditedByName", Me.LastEditedBy_Name)
        Me.SetAttributeValue(currentElement, "LastEditedByDisplayName", Me.LastEditedBy_DisplayName)
        Me.SetAttributeValue(currentElement, "isImageFolder", Me.IsImageFolder)

        Return currentElement
    End Function
End Class

''' <summary>
''' Add throws ArgumentException on a key that is already present, whereas assigning through the
''' indexer replaces the stored folder.
''' </summary>
Public Class FileFolderDictionary
    Inherits System.Collections.Generic.Dictionary(Of Integer, FileFolder)
    Public Sub New()
        MyBase.New()
    End Sub

End Class

Public Class FileFolderList
    Inherits BindingListBase(Of FileFolder)
    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' Builds the empty list, then loads the folders through the FromXml inherited from
    ''' BindingListBase.
    ''' </summary>
    Public Sub New(ByVal currentElement As System.Xml.XmlElement)
        MyClass.New()
        Me.FromXml(currentElement)
    End Sub

End Class
End Namespace
