Option Strict On
Option Explicit On
Imports GartaNia.Fundamentals.Enums
Imports StringHelperFunctions

Namespace Model.OneDrive
''' <summary>
''' Represents an OneDrive item in GartaNia.
''' </summary>
''' <remarks>
''' See more about OneDrive id here: https://msdn.microsoft.com/en-us/library/hh826546.aspx
''' The row Ids in the GartaNia.PublishedToOneDriveItem table. You can join it to the OneDrived_Shared.SharedItems table by these values.
''' If an item is discarded the SharedItems row will be deleted and inserted an original DNO into the PublishedItems row with the deleted items data.
''' </remarks>
Public Class PublishedToOneDriveItem
    Inherits GartaNiaObject


    ''' <summary>
    ''' The OneDriveId setter does not check this length.
    ''' </summary>
    Public Const OneDriveIdLength As Integer = 34

    Friend Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

#Region " Factory functions "
    ''' <summary>
    ''' Factory function as a preparated constructor
    ''' </summary>
    ''' <param name="provider">The current Provider object</param>
    ''' <returns>A new OneDriveItem object</returns>
    ''' <remarks>
    '''  The function is equivalent with the New() constructor.
    ''' </remarks>
    Public Shared Function Create(ByVal provider As Provider) As PublishedToOneDriveItem
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If

        Return New PublishedToOneDriveItem(provider)
    End Function

#End Region

#Region " Properties "
    ''' <summary>
    ''' Starts as String.Empty, so Delete and LoadById treat a new item as having no id.
    ''' </summary>
    Private _OneDriveId As String = String.Empty
    ''' <summary>
    ''' Maximum allowed length is OneDriveIdLength
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property OneDriveId() As String
        Get
            Return _OneDriveId
        End Get
        Set(ByVal Value As String)
            _OneDriveId = Value
        End Set
    End Property

    Private _TableId As TableId
    Public Property TableId() As TableId
        Get
            Return _TableId
        End Get
        Set(ByVal Value As TableId)
            _TableId = Value
        End Set
    End Property

    Private _RecordId As Integer
    Public Property RecordId() As Integer
        Get
            Return _RecordId
        End Get
        Set(ByVal Value As Integer)
            _RecordId = Value
        End Set
    End Property

    Private _UserId As Integer
    Public Property UserId() As Integer
        Get
            Return _UserId
        End Get
        Set(ByVal Value As Integer)
            _UserId = Value
        End Set
    End Property

    Private _PublishDate As Date
    Public Property PublishDate() As Date
        Get
            Return _PublishDate
        End Get
        Set(ByVal Value As Date)
            _PublishDate = Value
        End Set
    End Property

    ''' <summary>
    ''' This is a view over PublishDate, which holds UTC. At UTC+2, setting 10:00 local stores
    ''' 08:00. A value whose Kind is Unspecified is treated as local on set and as UTC on get.
    ''' </summary>
    Public Property PublishDate_Local() As Date
        Get
            Return _PublishDate.ToLocalTime
        End Get
        Set(ByVal value As Date)
            _PublishDate = value.ToUniversalTime
        End Set
    End Property


    ''' <summary>
    ''' Starts as String.Empty, and FromXml overwrites it only when the attribute exists.
    ''' </summary>
    Private _ETag As String = String.Empty
    Public Property ETag() As String
        Get
            Return _ETag
        End Get
        Set(ByVal Value As String)
            _ETag = Value
        End Set
    End Property

#End Region

#Region " Serialization "
    ''' <summary>
    ''' Returns a XmlElement of the object
    ''' </summary>
    ''' <param name="parentElement">The parent XmlElement</param>
    ''' <returns>A XmlElement representating the object.</returns>
    ''' <remarks>
    ''' The element will be a child of the parentElement.
    ''' </remarks>
    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
        Dim element As System.Xml.XmlElement = MyBase.ToXml(parentElement)

        SetAttribute(element, "oneDriveId", Me.OneDriveId)
        ' TableId is written as its integer value and cast back with CType in FromXml, so enum
        ' numbers must stay stable. Any integer is accepted back, including values the enum does
        ' not define.
        SetAttribute(element, "tableId", CInt(Me.TableId))
        SetAttribute(element, "recordId", Me.RecordId)
        SetAttribute(element, "userId", Me.UserId)
        SetAttribute(element, "publishDate", Me.PublishDate)
        SetAttribute(element, "eTag", Me.ETag)


        Return element
    End Function

    ''' <summary>
    ''' Loads the object from the XML
    ''' </summary>
    ''' <param name="provider">The current provider object</param>
    ''' <param name="currentElement">The current XmlElement to process</param>
    ''' <returns>The PublishedToOneDriveItem object</returns>
    ''' <remarks>
    ''' If the current element has an other name than the class name, an ArgumentException will be thrown.
    ''' </remarks>
    Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As PublishedToOneDriveItem

        ' Both names are lowercased, so the tag check ignores case. This differs from the exact
        ' comparison used by the other classes.
        If currentElement.Name.ToLower <> GetType(PublishedToOneDriveItem).Name.ToLower Then
            Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. " & _
                "Was {1}.", GetType(PublishedToOneDriveItem).Name, currentElement.Name))
        End If

        Dim retval As New PublishedToOneDriveItem(provider)
        With retval
            .OneDriveId = GetString(currentElement, "oneDriveId")
            .TableId = CType(GetInteger(currentElement, "tableId"), TableId)
            .RecordId = GetInteger(currentElement, "recordId")
            .UserId = GetInteger(currentElement, "userId")
            .PublishDate = GetDate(currentElement, "publishDate")
            ' eTag is optional. When it is absent, ETag keeps its String.Empty default.
            If currentElement.HasAttribute("eTag") Then .ETag = GetString(currentElement, "eTag")
        End With

        Return retval
    End Function

    ''' <summary>
    ''' Shadows, not Overrides, so only calls made through a PublishedToOneDriveItem reference get
    ''' this typed Clone. Calls through a GartaNiaObject reference get the base version.
    ''' </summary>
    Public Shadows Function Clone() As PublishedToOneDriveItem
        Return CType(MyBase.Clone(), PublishedToOneDriveItem)
    End Function

#End Region

#Region " Method implementations "
    ''' <summary>
    ''' Saves an OneDriveItem actual values to the table.
    ''' </summary>
    ''' <param name="provider">The current provider object</param>
    ''' <param name="item">This is the object to save</param>
    ''' <remarks>
    ''' If a row already exists with the same primary key, all values will be updated otherwise a new row will be inserted.
    ''' </remarks>
    Public Shared Sub Save(ByVal provider As Provider, ByVal item As PublishedToOneDriveItem)
        If provider Is Nothing Then Throw New ArgumentNullException("provider")

        provider.PublishedToOneDriveItem.Save(item)
    End Sub

    ''' <summary>
    ''' Saves an OneDriveItem actual values to the table.
    ''' </summary>
    ''' <remarks>
    ''' If a row already exists with the same primary key, all values will be updated otherwise a new row will be inserted.
    ''' </remarks>
    Public Sub Save()
        Me.Provider.PublishedToOneDriveItem.Save(Me)
    End Sub

    Public Shared Sub Delete(ByVal provider As Provider, ByVal oneDriveId As String)
        ' A Nothing or empty id returns before the provider is touched, so provider may be Nothing
        ' in that case.
        If String.IsNullOrEmpty(oneDriveId) Then
            Return
        End If
        provider.PublishedToOneDriveItem.Delete(oneDriveId)
    End Sub

    ''' <summary>
    ''' Deletes a OneDriveItem by its primary key.
    ''' </summary>
    ''' <remarks>
    ''' Only the deleted object will be unaffected.
    ''' </remarks>
    Public Sub Delete()
        ' An unsaved item with an empty OneDriveId deletes nothing.
        If String.IsNullOrEmpty(OneDriveId) Then
            Return
        End If
        Provider.PublishedToOneDriveItem.Delete(OneDriveId)
    End Sub
    ''' <summary>
    ''' Loads a Note by it's primary key from the table.
    ''' </summary>
    ''' <param name="provider">The current provider link.</param>
    ''' <param name="oneDriveId">The chosen row OneDriveId key.</param>
    ''' <returns>The related PublishedToOneDriveItem obect.</returns>
    ''' <remarks>
    ''' If the OneDriveId is a 0 the function return a Nothing.
    ''' If a PublishedToOneDriveItem is not find for the chosen OneDriveId, the function return a Nothing.
    ''' </remarks>
    Public Shared Function LoadById(ByVal provider As Provider, ByVal oneDriveId As String) As PublishedToOneDriveItem
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        Dim retval As PublishedToOneDriveItem = Nothing
        ' A Nothing or empty id returns Nothing without querying the provider.
        If Not String.IsNullOrEmpty(oneDriveId) Then
            retval = provider.PublishedToOneDriveItem.LoadById(oneDriveId)
        End If
        Return retval
    End Function

    ''' <summary>
    ''' Loads a Note by it's primary key from the table.
    ''' </summary>
    ''' <param name="provider">The current provider link.</param>
    ''' <param name="recordId">The chosen row RecordId key.</param>
    ''' <param name="tableId">The chosen row RecordId key.</param>
    ''' <returns>The related PublishedToOneDriveItem obect.</returns>
    ''' <remarks>
    ''' If the OneDriveId is a 0 the function return a Nothing.
    ''' If a PublishedToOneDriveItem is not find for the chosen OneDriveId, the function return a Nothing.
    ''' </remarks>
    Public Shared Function LoadByRecord(ByVal provider As Provider, ByVal recordId As Integer, ByVal tableId As TableId) As PublishedToOneDriveItem
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        Dim retval As PublishedToOneDriveItem = Nothing
        ' Record ids of 0 or below return Nothing without a query. tableId is not checked.
        If recordId > 0 Then
            retval = provider.PublishedToOneDriveItem.LoadByRecord(recordId, tableId)
        End If
        Return retval
    End Function
    Public Shared Function LoadByIds(ByVal provider As Provider, ByVal oneDriveIds As String) As GartaNiaObjectList(Of PublishedToOneDriveItem)
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        Dim retval As GartaNiaObjectList(Of PublishedToOneDriveItem) = Nothing
        If Not String.IsNullOrEmpty(oneDriveIds) Then
            retval = provider.PublishedToOneDriveItem.LoadByIds(oneDriveIds)
        End If
        ' This never returns Nothing. An empty input, or a Nothing from the provider, gives an
        ' empty list.
        If retval Is Nothing Then retval = New GartaNiaObjectList(Of PublishedToOneDriveItem)
        Return retval
    End Function
#End Region
End Class
End Namespace
