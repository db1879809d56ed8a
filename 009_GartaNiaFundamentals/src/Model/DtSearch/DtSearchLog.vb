' Holds one search-index log entry for a record, keyed by RecordId and TableId, with its document
' text, image text, field text, last edit time and last error. Instances come from Create,
' LoadByObject or FromXml. Save and LoadByObject hand the work to the provider's DtSearchLog
' store. ToXml and FromXml give an attribute-based XML round trip of every property.
Namespace Model.dtSearch
Public Class DtSearchLog
    Inherits GartaNia.Fundamentals.Model.GartaNiaObject

    ''' <summary>
    ''' This Friend constructor skips the null check that Create performs, so code inside the
    ''' assembly can build an instance without a provider.
    ''' </summary>
    Friend Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

    Public Shared Function Create(ByVal provider As Provider) As DtSearchLog
        If (provider Is Nothing) Then Throw New ArgumentNullException(NameOf(provider))

        Return New DtSearchLog(provider)

    End Function

    Private _RecordId As Integer
    Public Property RecordId As Integer
        Get
            Return _RecordId
        End Get
        Set(ByVal value As Integer)
            _RecordId = value
        End Set
    End Property

    Private _TableId As GartaNia.Fundamentals.Enums.TableId
    Public Property TableId As GartaNia.Fundamentals.Enums.TableId
        Get
            Return _TableId
        End Get
        Set(ByVal value As GartaNia.Fundamentals.Enums.TableId)
            _TableId = value
        End Set
    End Property

    Private _DocText As String
    Public Property DocText As String
        Get
            Return _DocText
        End Get
        Set(ByVal value As String)
            _DocText = value
        End Set
    End Property

    Private _ImageText As String
    Public Property ImageText As String
        Get
            Return _ImageText
        End Get
        Set(ByVal value As String)
            _ImageText = value
        End Set
    End Property

    Private _DocFields As String
    Public Property DocFields As String
        Get
            Return _DocFields
        End Get
        Set(ByVal value As String)
            _DocFields = value
        End Set
    End Property

    Private _LastEdited As Date
    Public Property LastEdited As Date
        Get
            Return _LastEdited
        End Get
        Set(ByVal value As Date)
            _LastEdited = value
        End Set
    End Property

    Private _LastError As String
    Public Property LastError As String
        Get
            Return _LastError
        End Get
        Set(ByVal value As String)
            _LastError = value
        End Set
    End Property

    ''' <summary>
    ''' The override is empty, so calling Reload leaves every property as it is. A fresh copy has to
    ''' be fetched with LoadByObject.
    ''' </summary>
    Public Overrides Sub Reload()
    End Sub

    ''' <summary>
    ''' Passes this instance to the provider's store and returns whatever integer the store returns.
    ''' Nothing here checks or changes the properties first.
    ''' </summary>
    Public Function Save() As Integer

        Return Provider.DtSearchLog.Save(Me)

    End Function

    ''' <summary>
    ''' Looks up the entry for the pair of record id and table id. The result comes straight from
    ''' the provider's store, including whatever the store returns when no entry exists.
    ''' </summary>
    Public Shared Function LoadByObject(provider As Provider, recordId As Integer, tableId As GartaNia.Fundamentals.Enums.TableId) As DtSearchLog

        If (provider Is Nothing) Then Throw New ArgumentNullException(NameOf(provider))

        Return provider.DtSearchLog.LoadByObject(recordId, tableId)

    End Function


    ''' <summary>
    ''' The attribute names written here must match the ones FromXml reads. Renaming one side alone
    ''' drops that value on the round trip.
    ''' </summary>
    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement

        Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)

        SetAttribute(currentElement, "recordId", RecordId)
        SetAttribute(currentElement, "tableId", TableId)
        SetAttribute(currentElement, "docText", DocText)
        SetAttribute(currentElement, "imageText", ImageText)
        SetAttribute(currentElement, "docFields", DocFields)
        SetAttribute(currentElement, "lastEdited", LastEdited)
        SetAttribute(currentElement, "lastError", LastError)

        Return currentElement
    End Function

    Public Shared Shadows Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As DtSearchLog
        ' The element's tag must equal the class name, or an ArgumentException is raised before
        ' any attribute is read.
        If currentElement.Name <> GetType(DtSearchLog).Name Then Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(DtSearchLog).Name, currentElement.Name))

        Dim result As New DtSearchLog(provider)
        result.RecordId = GetInteger(currentElement, "recordId")
        ' The attribute is read as an integer and converted to the TableId enum by implicit
        ' conversion.
        result.TableId = GetInteger(currentElement, "tableId")
        result.DocText = GetString(currentElement, "docText")
        result.ImageText = GetString(currentElement, "imageText")
        result.DocFields = GetString(currentElement, "docFields")
        result.LastEdited = GetDate(currentElement, "lastEdited")
        result.LastError = GetString(currentElement, "lastError")

        Return result
    End Function

End Class
End Namespace
