' Describes a stored, optionally shared set of search-result columns with creation and edit
' stamps, and converts it to and from XML. Persistence and lookups are all handed to the
' SearchResultView part of the provider. The columns travel as a nested list built through the
' SearchResultViewColumn provider part. The class is marked Obsolete with the error flag set to
' False, so callers still build but are warned.
Imports System.Xml
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model
    <Obsolete("Is not supported anymore", False)>
    Public Class SearchResultView
        Inherits GartaNiaObject

#Region "Public Shared functions"

        Public Shared Function Create(provider As Provider) As SearchResultView
            Return New SearchResultView(provider)
        End Function

#End Region

#Region "Public property"

        ''' <summary>
        ''' Counts the object as new exactly while SearchResultViewId is 0, so any other id,
        ''' including one read by FromXml, makes it count as existing.
        ''' </summary>
        Public Overrides ReadOnly Property IsNewObject As Boolean
            Get
                Return SearchResultViewId = 0
            End Get
        End Property

        Public Property SearchResultViewId As Integer
        ''' <summary>
        ''' Passes the raw Name through Label.GetLabel with this object's provider, so the text
        ''' shown can differ from the stored Name.
        ''' </summary>
        Public ReadOnly Property DisplayName() As String
            Get
                Return Label.GetLabel(_Name, Provider)
            End Get
        End Property

        ''' <summary>
        ''' A limit published for callers; nothing in this class truncates Name or checks it against
        ''' this value.
        ''' </summary>
        Public Const NameMaxLength As Integer = 50
        Public Property Name() As String

        Public Property Created As DateTime

        ''' <summary>
        ''' Created and LastEdited are held in UTC; the _LocalTime wrappers convert on get and set,
        ''' the same way SearchResult does.
        ''' </summary>
        Public Property Created_LocalTime As Date
            Get
                Return Created.ToLocalTime()
            End Get
            Set(value As Date)
                Created = value.ToUniversalTime
            End Set
        End Property

        Public Property CreatedBy As Integer

        ''' <summary>
        ''' The display names start as String.Empty rather than Nothing, but FromXml overwrites them
        ''' with whatever GetString returns.
        ''' </summary>
        Public Property CreatedBy_DisplayName As String = String.Empty

        Public Property LastEdited As Date

        Public Property LastEdited_LocalTime As Date
            Get
                Return LastEdited.ToLocalTime()
            End Get
            Set(value As Date)
                LastEdited = value.ToUniversalTime
            End Set
        End Property

        Public Property LastEditedBy As Integer

        Public Property LastEditedBy_DisplayName As String = String.Empty

        Public Property Columns As GartaNiaObjectList(Of SearchResultViewColumn)

        Public Property [Shared] As Boolean

        Public Property Type As SearchResultViewType

#End Region

#Region "Public function"

        ''' <summary>
        ''' Hands the whole object to the provider and returns the provider's integer result
        ''' unchanged.
        ''' </summary>
        Public Function Save() As Integer
            Return Provider.SearchResultView.Save(Me)
        End Function

        ''' <summary>
        ''' Deletes by id alone, so it acts on whatever SearchResultViewId currently holds,
        ''' including 0.
        ''' </summary>
        Public Sub Delete()
            Provider.SearchResultView.Delete(SearchResultViewId)
        End Sub

        Public Shared Function LoadById(provider As Provider, searchResultViewId As Integer) As SearchResultView
            Return provider.SearchResultView.LoadById(searchResultViewId)
        End Function

        Public Shared Function LoadAll(provider As Provider) As GartaNiaObjectList(Of SearchResultView)
            Return provider.SearchResultView.LoadAll()
        End Function

        Public Shared Function LoadAllForUser(provider As Provider, userId As Integer) As GartaNiaObjectList(Of SearchResultView)
            Return provider.SearchResultView.LoadSearchResultViewsForUser(userId)
        End Function

        Public Shared Function CheckName(provider As Provider, searchResultViewId As Integer, name As String) As Boolean
            Return provider.SearchResultView.CheckName(searchResultViewId, name)
        End Function

        Public Shared Function Search(provider As Provider, searchString As String) As GartaNiaObjectList(Of SearchResultView)
            Return provider.SearchResultView.Search(searchString)
        End Function

        Public Overrides Sub Reload()
        End Sub

        ''' <summary>
        ''' Columns are written as a child named "columns" only when the list exists; FromXml reads
        ''' it back under that name.
        ''' </summary>
        Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
            Dim currentElement As XmlElement = MyBase.ToXml(parentElement)

            SetAttribute(currentElement, "searchResultViewId", SearchResultViewId)
            SetAttribute(currentElement, "name", Name)
            SetAttribute(currentElement, "createdBy", CreatedBy)
            SetAttribute(currentElement, "createdBy_DisplayName", CreatedBy_DisplayName)
            SetAttribute(currentElement, "created", Created)
            SetAttribute(currentElement, "lastEditedBy", LastEditedBy)
            SetAttribute(currentElement, "lastEdited", LastEdited)
            SetAttribute(currentElement, "lastEditedBy_DisplayName", LastEditedBy_DisplayName)

            If Columns IsNot Nothing Then
                Columns.ToXml(currentElement, "columns")
            End If

            SetAttribute(currentElement, "shared", [Shared])
            SetAttribute(currentElement, "type", CInt(Type))

            Return currentElement
        End Function

        ''' <summary>
        ''' Checks the provider and the element's tag name before reading anything, and throws
        ''' ArgumentException naming the expected and actual tags when they differ.
        ''' </summary>
        Public Shared Function FromXml(provider As Provider, currentElement As XmlElement) As SearchResultView

            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            If currentElement.Name <> GetType(SearchResultView).Name Then Throw New ArgumentException($"The tag name of the current element in the XML is not correct. Expected: {GetType(SearchResultView).Name}. Was {currentElement.Name}.")

            ' Type is cast straight from the integer attribute, and CType to an enum does not
            ' check that the number is a defined member.
            Return New SearchResultView(provider) With {
                .SearchResultViewId = GetInteger(currentElement, "searchResultViewId"),
                .Name = GetString(currentElement, "name"),
                .CreatedBy = GetInteger(currentElement, "createdBy"),
                .CreatedBy_DisplayName = GetString(currentElement, "createdBy_DisplayName"),
                .Created = GetDate(currentElement, "created"),
                .LastEditedBy = GetInteger(currentElement, "lastEditedBy"),
                .LastEditedBy_DisplayName = GetString(currentElement, "lastEditedBy_DisplayName"),
                .LastEdited = GetDate(currentElement, "lastEdited"),
                .Columns = GartaNiaObjectList(Of SearchResultViewColumn).FromXml(provider.SearchResultViewColumn, currentElement, "columns"),
                .[Shared] = GetBoolean(currentElement, "shared"),
                .Type = CType(GetInteger(currentElement, "type"), SearchResultViewType)
            }

        End Function

#End Region

#Region "Private sub"

        ''' <summary>
        ''' Private, so Create and FromXml are the only ways to obtain an instance.
        ''' </summary>
        Private Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

#End Region

    End Class
End Namespace
