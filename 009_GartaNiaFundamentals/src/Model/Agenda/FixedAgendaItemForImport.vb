' Carries one fixed agenda item, with its document's title and extension, as a candidate for
' import into a meeting. LoadFixedItemsForImport fetches the candidates for a committee and
' meeting. ImportFixedItem passes one item with the target meeting id to provider.AgendaItem and
' returns its integer result. AlreadyImportedAgendaItemId and ShouldBeImported are per-item
' markers used during selection, and only the first is written to XML.
Option Strict On
Option Explicit On
Option Infer Off

Imports System.Drawing
Imports System.Xml

Namespace Model.Agenda

    ''' <summary>
    ''' Object for loading of fixed items for transfer from one agenda to another
    ''' </summary>
    Public Class FixedAgendaItemForImport
        Inherits GartaNiaObject

#Region " Properties "

        Public Property AgendaItemId() As Integer
        Public Property DocumentId() As Integer

        Public Const TitleMaxLength As Integer = 300
        Public Property Title() As String = String.Empty

        Public Const ExtensionMaxLength As Integer = 50
        Public Property Extension() As String = ""

        ''' <summary>
        ''' Picks the icon only from the lower-cased extension, treating the document as a local
        ''' file with every other flag off. ToLower throws if Extension is Nothing, and its
        ''' empty-string default avoids that on new objects.
        ''' </summary>
        Public ReadOnly Property Image() As Enums.Images
            Get
                Return Document.GetImage(Extension.ToLower, Enums.DocumentType.Local, False, Enums.LinkType.FolderPath, False, False, False, False, Enums.OutlookItemKind.None, False, False, False, False, SigningEnums.SigningType.None)
            End Get
        End Property

        Public Property Bitmap As Bitmap

        ''' <summary>
        ''' 0 means no import is recorded. Any positive value makes IsAlreadyImported True.
        ''' </summary>
        Public Property AlreadyImportedAgendaItemId As Integer = 0

        Public ReadOnly Property IsAlreadyImported As Boolean
            Get
                Return AlreadyImportedAgendaItemId > 0
            End Get
        End Property

        Public Property ShouldBeImported As Boolean = True

#End Region

#Region " FactoryMethods "

        ''' <summary>
        ''' Takes no provider, so the base object is built without one. FromXml relies on this
        ''' constructor.
        ''' </summary>
        Friend Sub New()

        End Sub


        Public Shared Function Create(ByVal provider As Provider) As AgendaItem
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return New AgendaItem(provider)
        End Function

#End Region

#Region "XML"

        ''' <summary>
        ''' Bitmap, Image and ShouldBeImported are not written. Only the two ids, title, extension
        ''' and the import marker round-trip through FromXml.
        ''' </summary>
        Public Overrides Function ToXml(ByVal parentElement As XmlElement) As XmlElement
            Dim currentElement As XmlElement = MyBase.ToXml(parentElement)

            SetAttribute(currentElement, "agendaItemId", Me.AgendaItemId)
            SetAttribute(currentElement, "documentId", Me.DocumentId)

            SetAttribute(currentElement, "title", Me.Title)
            SetAttribute(currentElement, "extension", Me.Extension)

            SetAttribute(currentElement, "alreadyImportedAgendaItemId", Me.AlreadyImportedAgendaItemId)

            Return currentElement
        End Function

        Public Shared Function FromXml(currentElement As XmlElement) As FixedAgendaItemForImport
            ' Unlike the other classes here, this tag check ignores case, so
            ' fixedagendaitemforimport is accepted as well.
            If Not currentElement.Name.ToLower = GetType(FixedAgendaItemForImport).Name.ToLower Then
                Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(FixedAgendaItemForImport).Name, currentElement.Name))
            End If

            Return New FixedAgendaItemForImport() With {
                .AgendaItemId = SerializableObject.GetInteger(currentElement, "agendaItemId"),
                .DocumentId = SerializableObject.GetInteger(currentElement, "documentId"),
                .Title = SerializableObject.GetString(currentElement, "title"),
                .Extension = SerializableObject.GetString(currentElement, "extension"),
                .AlreadyImportedAgendaItemId = SerializableObject.GetInteger(currentElement, "alreadyImportedAgendaItemId")
            }
        End Function

#End Region

#Region "Access Methods"

        Public Shadows Function Clone() As FixedAgendaItemForImport
            Return DirectCast(MyBase.Clone(), FixedAgendaItemForImport)
        End Function

#End Region

#Region "Data"

        ''' <summary>
        ''' Asks the provider for the fixed items belonging to committeeId that are offered for
        ''' meetingId.
        ''' </summary>
        Public Shared Function LoadFixedItemsForImport(provider As Provider, committeeId As Integer, meetingId As Integer) As GartaNiaObjectList(Of FixedAgendaItemForImport)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.AgendaItem.LoadFixedItemsForImport(committeeId, meetingId)
        End Function

        ''' <summary>
        ''' Returns the provider's integer result for importing item into meetingId.
        ''' </summary>
        Public Shared Function ImportFixedItem(provider As Provider, meetingId As Integer, item As FixedAgendaItemForImport) As Integer
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.AgendaItem.ImportFixedItem(meetingId, item)
        End Function

#End Region

    End Class

End Namespace
