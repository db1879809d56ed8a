' Describes a case file as a tree element whose numbering, audit, lock and custom data fields
' round-trip through XML attributes, and provides a bindable list of such files. FromXml lets
' TreeElement read its part first and then fills each property from a named attribute. ToXml takes
' the element the base class produces and writes the same names back, so every attribute name must
' match between the two methods. Id doubles as the primary key for the designer interfaces.
' FileNumber, Summary and the local-time views are not written to XML.
Imports System.IO
Imports System.Xml
Imports GartaNia.Fundamentals.Interfaces

Namespace Objects
''' <summary>
''' A tree element for a case file with numbering, audit fields, lock owner and custom data, kept as
''' XML attributes.
''' </summary>
Public Class File
    Inherits TreeElement
    Implements GartaNia.Fundamentals.Interfaces.Designer.ICustomData, GartaNia.Fundamentals.Interfaces.Designer.IEditableObject

#Region "Properties"
    Public Property DocumentCount As Integer
    Public Property Rank As Integer
    Public Property Id As Integer
    Public Property OUId As Integer
    Public Property FileId As Integer
    Public Property Year As Integer
    Public Property Sequence As Integer
    Public Property Title As String
    Public Property TypeId As Integer
    ''' <summary>
    ''' Sort is read with the double reader and written as text from Double.ToString, which formats
    ''' the number with the current culture.
    ''' </summary>
    Public Property Sort As Double
    ''' <summary>
    ''' Guid is kept as the string read from the attribute and is not parsed or checked.
    ''' </summary>
    Public Property Guid As String
    ''' <summary>
    ''' LastUsed has no local-time view, so it is read and written as the Date it holds.
    ''' </summary>
    Public Property LastUsed As Date
    Public Property Created As Date
    ''' <summary>
    ''' Created is kept in UTC and this view converts on every get and set. ToLocalTime treats a
    ''' Date of Kind Unspecified as UTC, while ToUniversalTime treats it as local.
    ''' </summary>
    Public Property Created_LocalTime As Date
        Get
            Return Me.Created.ToLocalTime
        End Get
        Set(value As Date)
            Me.Created = value.ToUniversalTime
        End Set
    End Property

    ''' <summary>
    ''' CreatedBy is an integer, and the two text fields after it are read from and written to
    ''' separate attributes, so nothing here keeps them consistent with it.
    ''' </summary>
    Public Property CreatedBy As Integer
    Public Property CreatedBy_Name As String
    Public Property CreatedBy_DisplayName As String

    Public Property LastEdited As Date
    ''' <summary>
    ''' Same UTC rule as Created_LocalTime, applied to LastEdited.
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

    ''' <summary>
    ''' IsLockedBy is an integer that round-trips like the other fields; nothing in this class sets
    ''' or clears it.
    ''' </summary>
    Public Property IsLockedBy As Integer
    ''' <summary>
    ''' CustomData is an opaque string carried through the customData attribute without any
    ''' processing.
    ''' </summary>
    Public Property CustomData As String Implements GartaNia.Fundamentals.Interfaces.Designer.ICustomData.CustomData
    ''' <summary>
    ''' Returns Id, so the key stays 0 until the file has been stored.
    ''' </summary>
    Public Function GetPrimaryKey() As Integer Implements Interfaces.Designer.IEditableObject.GetPrimaryKey
        Return Id
    End Function
    ''' <summary>
    ''' An Id of 0 means the file has not been stored yet.
    ''' </summary>
    Public Function ObjectIsCreated() As Boolean Implements Interfaces.Designer.IEditableObject.ObjectIsCreated
        Return Id <> 0
    End Function

    ''' <summary>
    ''' Derived from Year and Sequence; the setter discards its value. Example: Year 2024 and
    ''' Sequence 17 give "24-17". When Year.ToString has two characters or fewer, the prefix is
    ''' empty, as in "-17".
    ''' </summary>
    Public Property FileNumber As String
        Get
            ' Substring drops the first two characters of the year text. Year 987 therefore keeps
            ' only "7", and with Sequence 3 the result is "7-3".
            Return Year.ToString.Substring(Math.Min(2, Year.ToString.Length)) & "-" & Sequence.ToString
        End Get
        Set(value As String)
            ' Do nothing
        End Set
    End Property

    ''' <summary>
    ''' Summary is neither read by FromXml nor written by ToXml, so it does not survive an XML round
    ''' trip.
    ''' </summary>
    Public Property Summary As String
    Public Const DescriptionMaxLength As Integer = 300
    Private _Description As String
    Public Property Description As String
        Get
            Return _Description
        End Get
        Set(value As String)
            _Description = value
        End Set
    End Property
#End Region

    Public Sub New()
        ' TreeElement initialises its own state before any property of this class is set.
        MyBase.New()
    End Sub

    Public Sub New(ByVal currentElement As XmlElement)
        ' Builds a file straight from an element by running FromXml on a freshly constructed
        ' instance.
        MyClass.New()
        Me.FromXml(currentElement)
    End Sub

    Public Overrides Sub FromXml(ByVal currentElement As XmlElement)
        Dim ex As Exception

        ' TreeElement reads its own part of the element before this class reads its attributes.
        MyBase.FromXml(currentElement)

        Me.Id = Me.GetAttributeValueInteger(currentElement, "id")
        Me.OUId = Me.GetAttributeValueInteger(currentElement, "ouId")
        Me.FileId = Me.GetAttributeValueInteger(currentElement, "fileId")
        Me.Year = Me.GetAttributeValueInteger(currentElement, "year")
        Me.Sequence = Me.GetAttributeValueInteger(currentElement, "sequence")
        Me.Title = Me.GetAttributeValue(currentElement, "title")
        Me.TypeId = Me.GetAttributeValueInteger(currentElement, "typeId")
        Me.Sort = Me.GetAttributeValueDouble(currentElement, "sort")
        Me.Guid = Me.GetAttributeValue(currentElement, "guid")
        ' Created and LastEdited are assigned as the date reader returns them, so the local-time
        ' views convert according to the Kind that reader gives them.
        Me.Created = Me.GetAttributeValueDate(currentElement, "created")
        Me.CreatedBy = Me.GetAttributeValueInteger(currentElement, "createdBy")
        Me.CreatedBy_Name = Me.GetAttributeValue(currentElement, "createdByName")
        Me.CreatedBy_DisplayName = Me.GetAttributeValue(currentElement, "createdByDisplayName")
        Me.LastEdited = Me.GetAttributeValueDate(currentElement, "lastEdited")
        Me.LastEditedBy = Me.GetAttributeValueInteger(currentElement, "lastEditedBy")
        Me.LastEditedBy_Name = Me.GetAttributeValue(currentElement, "lastEditedByName")
        ' This attribute name starts with a capital L, unlike its neighbours. ToXml writes the
        ' same spelling, and changing only one side loses the value.
        Me.LastEditedBy_DisplayName = Me.GetAttributeValue(currentElement, "LastEditedByDisplayName")
        Me.IsLockedBy = Me.GetAttributeValueInteger(currentElement, "isLockedBy")
        Me.CustomData = Me.GetAttributeValue(currentElement, "customData")
        Me.LastUsed = Me.GetAttributeValueDate(currentElement, "lastUsed")
        Me.Rank = Me.GetAttributeValueInteger(currentElement, "rank")
        Me.DocumentCount = Me.GetAttributeValueInteger(currentElement, "documentCount")

        ' A failure while reading description is swallowed and leaves the previous Description in
        ' place.
        Try
            _Description = Me.GetAttributeValue(currentElement, "description")
        Catch ex
        End Try
    End Sub

    Public Overrides Function ToXml(ByVal parentElement As XmlElement) As XmlElement
        Dim currentElement As XmlElement

        ' The base ToXml supplies the element, and each attribute below mirrors one read in
        ' FromXml.
        currentElement = MyBase.ToXml(parentElement)

        Me.SetAttributeValue(currentElement, "id", Me.Id)
        Me.SetAttributeValue(currentElement, "ouId", Me.OUId)
        Me.SetAttributeValue(currentElement, "fileId", Me.FileId)
        Me.SetAttributeValue(currentElement, "year", Me.Year)
        Me.SetAttributeValue(currentElement, "sequence", Me.Sequence)
        Me.SetAttributeValue(currentElement, "title", Me.Title)
        Me.SetAttributeValue(currentElement, "typeId", Me.TypeId)
        Me.SetAttributeValue(currentElement, "sort", Me.Sort.ToString)
        Me.SetAttributeValue(currentElement, "guid", Me.Guid)
        ' Created and LastEdited are written as held, in UTC, and not as their local-time views.
        Me.SetAttributeValue(currentElement, "created", Me.Created)
        Me.SetAttributeValue(currentElement, "createdBy", Me.CreatedBy)
        Me.SetAttributeValue(currentElement, "createdByName", Me.CreatedBy_Name)
        Me.SetAttributeValue(currentElement, "createdByDisplayName", Me.CreatedBy_DisplayName)
        Me.SetAttributeValue(currentElement, "lastEdited", Me.LastEdited)
        Me.SetAttributeValue(currentElement, "lastEditedBy", Me.LastEditedBy)
        Me.SetAttributeValue(currentElement, "lastEditedByName", Me.LastEditedBy_Name)
        Me.SetAttributeValue(currentElement, "LastEditedByDisplayName", Me.LastEditedBy_DisplayName)
        Me.SetAttributeValue(currentElement, "isLockedBy", Me.IsLockedBy)
        Me.SetAttributeValue(currentElement, "customData", Me.CustomData)
        Me.SetAttributeValue(currentElement, "lastUsed", Me.LastUsed)
        Me.SetAttributeValue(currentElement, "rank", Me.Rank)
        Me.SetAttributeValue(currentElement, "documentCount", Me.DocumentCount)
        Me.SetAttributeValue(currentElement, "description", Me.Description)

        Return currentElement
    End Function

    Public Sub CustomDataObjectSave() Implements Interfaces.Designer.ICustomData.CustomDataObjectSave
        Throw New NotImplementedException("CustomDataObjectSave")
    End Sub

    Public Sub CustomDataObjectSaveByUserId(userId As Integer) Implements Interfaces.Designer.ICustomData.CustomDataObjectSaveByUserId
        Throw New NotImplementedException("CustomDataObjectSaveByUserId")
    End Sub

End Class

''' <summary>
''' Bindable list of File items. Its element constructor fills the list through the inherited
''' FromXml.
''' </summary>
Public Class FileList
    Inherits BindingListBase(Of File)

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal currentElement As XmlElement)
        ' Runs the parameterless constructor, which calls the base constructor, before the element
        ' is loaded.
        MyClass.New()
        Me.FromXml(currentElement)
    End Sub

End Class
End Namespace
