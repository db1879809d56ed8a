#Region " Namespace Def "

Option Explicit On 
Option Strict On

Imports System.Drawing

Namespace Model

#End Region
	''' <summary>
	''' This is one logged activity. Its fields go to and come from XML through ToXml and FromXml
	''' under matching attribute names.
	''' </summary>
	Public Class Activity
		Inherits GartaNiaObject

		Public Sub New()
			MyBase.New()
		End Sub

		''' <summary>
		'''  This Constructor sets the user name of the activity.
		''' </summary>
		''' <param name="userName"></param>
		''' <remarks></remarks>
		Public Sub New(ByVal userName As String)
			MyBase.New()
			' Only the user name is set. The numeric fields stay 0, the strings stay Nothing and
			' EventDate keeps its default value.
			Me.UserName = userName
		End Sub


		''' <summary>
		''' Converts this object to its XML representation
		''' </summary>
		''' <param name="parentElement"></param>
		''' <returns>Returns the XmlElement with all needed subelements etc added.</returns>
		''' <remarks></remarks>
		Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
			Dim thisElement As System.Xml.XmlElement

			' Base class
			thisElement = MyBase.ToXml(parentElement)

			' The attribute names here must match the ones FromXml reads. Renaming only one side
			' loses that value on a round trip.
			SetAttribute(thisElement, "activityId", Me.ActivityId)
			SetAttribute(thisElement, "eventId", Me.EventId)
			' The enum is stored as its number. FromXml casts it back with CType, which does not
			' check that the number is defined, so an unknown value passes through unchanged.
			SetAttribute(thisElement, "activityTypeId", CType(Me.ActivityTypeInstance, Integer))
			SetAttribute(thisElement, "eventTypeId", Me.EventTypeId)
			SetAttribute(thisElement, "title", Me.Title)
			SetAttribute(thisElement, "userName", Me.UserName)
			SetAttribute(thisElement, "extraData", Me.ExtraData)
			SetAttribute(thisElement, "eventDate", Me.EventDate)
			SetAttribute(thisElement, "fullRecordsCount", Me.FullRecordsCount)

			Return thisElement
		End Function

		''' <summary>
		''' Instansiates this object based on the XML code.
		''' </summary>
		''' <param name="provider"></param>
		''' <param name="currentElement"></param>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As Activity

			' Only the attributes that this class's ToXml writes are read back here. What happens
			' when an attribute is missing is decided by the SerializableObject helpers.
			Return New Activity With {.ActivityId = SerializableObject.GetInteger(currentElement, "activityId"),
										.EventId = SerializableObject.GetInteger(currentElement, "eventId"),
										.ActivityTypeInstance = CType(SerializableObject.GetInteger(currentElement, "activityTypeId"), Fundamentals.Model.Designer.Activity.ActivityType),
										.EventTypeId = SerializableObject.GetInteger(currentElement, "eventTypeId"),
										.Title = SerializableObject.GetString(currentElement, "title"),
										.UserName = SerializableObject.GetString(currentElement, "userName"),
										.ExtraData = SerializableObject.GetString(currentElement, "extraData"),
										.EventDate = SerializableObject.GetDate(currentElement, "eventDate"),
										.FullRecordsCount = SerializableObject.GetInteger(currentElement, "fullRecordsCount")}
		End Function


		''' <summary>
		''' All activities which has something to do with this document predecessors.
		''' </summary>
		''' <param name="provider"></param>
		''' <param name="documentId"></param>
		''' <param name="selectDocuments"></param>
		''' <param name="selectNotes"></param>
		''' <param name="selectConversations"></param>
		''' <param name="selectDocumentShortcut"></param>
		''' <param name="selectDocumentIngoings"></param>
		''' <param name="selectDocumentOutgoings"></param>
		''' <param name="selectDocumentInternals"></param>
		''' <param name="selectDocumentWorkingDocument"></param>
		''' <param name="selectDocumentNone"></param>
		''' <param name="maxRecordsToGet"></param>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Shared Function LoadActivitiesByFiletId(ByVal provider As Provider, ByVal documentId As Integer,
													   Optional ByVal selectDocuments As Boolean = True,
													   Optional ByVal selectNotes As Boolean = True,
													   Optional ByVal selectConversations As Boolean = True,
													   Optional ByVal selectDocumentShortcut As Boolean = True,
													   Optional ByVal selectDocumentIngoings As Boolean = True,
													   Optional ByVal selectDocumentOutgoings As Boolean = True,
													   Optional ByVal selectDocumentInternals As Boolean = True,
													   Optional ByVal selectDocumentWorkingDocument As Boolean = True,
													   Optional ByVal selectDocumentNone As Boolean = True,
													   Optional ByVal maxRecordsToGet As Integer = 50) As GartaNiaObjectList(Of Activity)
			' This throws ArgumentException, not ArgumentNullException. A handler that catches
			' only ArgumentNullException will not catch it.
			If provider Is Nothing Then Throw New ArgumentException("provider is nothing")

			' Every filter defaults to True, so leaving them all out selects every kind. At most
			' 50 records are requested unless maxRecordsToGet is given.
			Return provider.Activity.LoadActivitiesByFiletId(documentId, selectDocuments, selectNotes, selectConversations, selectDocumentShortcut,
													   selectDocumentIngoings, selectDocumentOutgoings, selectDocumentInternals, selectDocumentWorkingDocument, selectDocumentNone, maxRecordsToGet)

		End Function


		''' <summary>
		''' Creates a clone of this activity
		''' </summary>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Overloads Function Clone() As Activity
			' This works only if the base Clone returns an Activity; otherwise CType throws
			' InvalidCastException.
			Return CType(MyBase.Clone, Activity)
		End Function

		''' <summary>
		''' Returns an image to use for the activity type.
		''' </summary>
		''' <param name="activityType"></param>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Function GetImageByActivityType(activityType As Fundamentals.Model.Designer.Activity.ActivityType) As Image
			' Placeholder so that we can return something.
			Return New Bitmap(10, 10)
		End Function

		''' <summary>
		''' Renaming any of these properties needs matching changes in both ToXml and FromXml.
		''' </summary>
		Public Property ActivityId() As Integer

		Public Property EventId() As Integer

		Public Property ActivityTypeInstance() As Fundamentals.Model.Designer.Activity.ActivityType

		Public Property EventTypeId() As Integer

		Public Property Title() As String

		Public Property UserName() As String

		Public Property ExtraData() As String

		Public Property EventDate() As Date

		Public Property FullRecordsCount() As Integer
	End Class
End Namespace
