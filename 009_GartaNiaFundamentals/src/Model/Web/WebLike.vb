' Represents one like placed on a record, which is identified by a record id paired with a table
' id, along with who created the like and when. The shared methods check the provider and then
' hand each request to provider.WebLike, which does the loading, counting, liking and unliking.
' This class adds only argument checks and, for stream loading, the conversion of id lists into
' comma-separated strings. ToXml and FromXml mirror each other, so an instance can be carried as
' an XML element and rebuilt with the same property values.
Namespace Model.Web

  Public Class WebLike
    Inherits GartaNiaObject

#Region "Construction"

    ''' <summary>
    ''' Friend constructor, so outside the assembly new instances come from Create or FromXml.
    ''' </summary>
    Friend Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

#End Region

#Region "Properties"
    ' The value of the property
    Private _WebLikeId As Integer = Nothing

    Public Property WebLikeId As Integer
      Get
        Return Me._WebLikeId
      End Get
      Set(value As Integer)
        Me._WebLikeId = value
      End Set
    End Property

    ' The value of the property
    Private _RecordId As Integer = Nothing

    Public Property RecordId As Integer
      Get
        Return Me._RecordId
      End Get
      Set(value As Integer)
        Me._RecordId = value
      End Set
    End Property

    ' The value of the property
    Private _TableId As Enums.TableId = Nothing

    ''' <summary>
    ''' TableId says which table RecordId belongs to, and every record-level method below takes the
    ''' two values together.
    ''' </summary>
    Public Property TableId As Enums.TableId
      Get
        Return Me._TableId
      End Get
      Set(value As Enums.TableId)
        Me._TableId = value
      End Set
    End Property

    ' The value of the property
    Private _Created As DateTime = Nothing

    ''' <summary>
    ''' Starts as Nothing, which for DateTime is DateTime.MinValue, until it is set or read from
    ''' XML.
    ''' </summary>
    Public Property Created As DateTime
      Get
        Return Me._Created
      End Get
      Set(value As DateTime)
        Me._Created = value
      End Set
    End Property

    ' The value of the property
    Private _CreatedBy As Integer = Nothing

    Public Property CreatedBy As Integer
      Get
        Return Me._CreatedBy
      End Get
      Set(value As Integer)
        Me._CreatedBy = value
      End Set
    End Property

    ' The value of the property
    Public Const CreatedByNameMaxLength As Integer = 50
    Private _CreatedByName As String = Nothing

    ''' <summary>
    ''' The setter stores a string of any length, and CreatedByNameMaxLength is only published as a
    ''' constant without being applied here.
    ''' </summary>
    Public Property CreatedByName As String
      Get
        Return Me._CreatedByName
      End Get
      Set(value As String)
        Me._CreatedByName = value
      End Set
    End Property
#End Region

#Region "Shared Function Create"
    ' ====================================================================================================
    ' This Function creates a new WebLike object. 
    ' ====================================================================================================
    Public Shared Function Create(provider As Provider) As WebLike
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return New WebLike(provider)
    End Function
#End Region

    ''' <summary>
    ''' Empty override, so Reload leaves every property unchanged.
    ''' </summary>
    Public Overrides Sub Reload()

    End Sub

#Region "Shared Function LoadByRecord"
    ' ====================================================================================================
    ' This Function loads the WebLike objects of a record. 
    ' ====================================================================================================
    Public Shared Function LoadByRecord(provider As Provider, recordId As Integer, tableId As Enums.TableId) As GartaNiaObjectList(Of WebLike)
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      ' recordId must be positive; for example, 0 or -5 throws ArgumentOutOfRangeException before
      ' the provider is called, while tableId is passed on unchecked.
      If recordId <= 0 Then Throw New ArgumentOutOfRangeException("recordId", recordId, "The parameter has the value of 0 or below")
      Return provider.WebLike.LoadByRecord(recordId, tableId)
    End Function
#End Region

    ''' <summary>
    ''' Loads the likes for a batch of documents and comments in one provider call by turning each
    ''' id list into a comma-separated string; for example, document ids 4, 9 and 12 become
    ''' "4,9,12", and an empty list becomes an empty string. Both lists must be non-null, because
    ''' For Each over Nothing throws NullReferenceException.
    ''' </summary>
    Public Shared Function LoadStreamWebLikes(provider As Provider, documentIds As GartaNiaObjectList(Of Integer), webCommentIds As GartaNiaObjectList(Of Integer)) As GartaNiaObjectList(Of WebLike)
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Dim documentIdStrings As New GartaNiaObjectList(Of String)()
      For Each documentId As Integer In documentIds
        documentIdStrings.Add(documentId.ToString())
      Next

      Dim commentIdStrings As New GartaNiaObjectList(Of String)()
      For Each commentId As Integer In webCommentIds
        commentIdStrings.Add(commentId.ToString())
      Next
      Return provider.WebLike.LoadStreamWebLikes(String.Join(",", documentIdStrings.ToArray()), String.Join(",", commentIdStrings.ToArray()))
    End Function

#Region "Shared Function LoadAll"
    ' ====================================================================================================
    ' This Function loads all WebLike objects. 
    ' ====================================================================================================
    Public Shared Function LoadAll(provider As Provider) As GartaNiaObjectList(Of WebLike)
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return provider.WebLike.LoadAll()
    End Function
#End Region

    ''' <summary>
    ''' Like is bracketed because it is a Visual Basic operator keyword. Unlike LoadByRecord, this
    ''' method does not range-check recordId and returns the provider's integer unchanged.
    ''' </summary>
    Public Shared Function [Like](provider As Provider, recordId As Integer, tableId As Enums.TableId) As Integer
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return provider.WebLike.[Like](recordId, tableId)
    End Function

    ''' <summary>
    ''' Counterpart of [Like] for the same record id and table id pair, returning the provider's
    ''' integer unchanged.
    ''' </summary>
    Public Shared Function Unlike(provider As Provider, recordId As Integer, tableId As Enums.TableId) As Integer
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return provider.WebLike.Unlike(recordId, tableId)
    End Function

    Public Shared Function GetCountByRecord(provider As Provider, recordId As Integer, tableId As Enums.TableId) As Integer
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return provider.WebLike.GetCountByRecord(recordId, tableId)
    End Function

    Public Shared Function Exists(provider As Provider, recordId As Integer, tableId As Enums.TableId) As Boolean
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return provider.WebLike.Exists(recordId, tableId)
    End Function

#Region "ToXml / FromXml"
    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)
      Me.SetAttribute(currentElement, "webLikeId", Me.WebLikeId)
      Me.SetAttribute(currentElement, "recordId", Me.RecordId)
      ' TableId is written as its integer value, and FromXml reads it back with GetInteger.
      Me.SetAttribute(currentElement, "tableId", CInt(Me.TableId))
      ' Created is written through SetAttribute and read back with GetDate, so the two must agree
      ' on the date text for a round trip.
      Me.SetAttribute(currentElement, "created", Me.Created)
      Me.SetAttribute(currentElement, "createdBy", Me.CreatedBy)
      Me.SetAttribute(currentElement, "createdByName", Me.CreatedByName)
      Return currentElement
    End Function
    Public Shared Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As WebLike
      ' Rejects any element whose tag is not WebLike with ArgumentException.
      If currentElement.Name <> GetType(WebLike).Name Then Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(WebLike).Name, currentElement.Name))
      Dim obj As New WebLike(provider)
      obj.WebLikeId = GetInteger(currentElement, "webLikeId")
      obj.RecordId = GetInteger(currentElement, "recordId")
      ' The integer is assigned to the enum property without checking that it names a defined
      ' TableId member.
      obj.TableId = GetInteger(currentElement, "tableId")
      obj.Created = GetDate(currentElement, "created")
      obj.CreatedBy = GetInteger(currentElement, "createdBy")
      obj.CreatedByName = GetString(currentElement, "createdByName")
      Return obj
    End Function
#End Region

  End Class

End Namespace
