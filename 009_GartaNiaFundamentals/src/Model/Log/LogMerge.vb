' Holds one logged merge: the merging user, the merge time in UTC, the merge kind and three string
' payloads. Instances come from Create, which rejects a null provider, or from FromXml, and both
' keep construction behind the private constructor. ToXml and FromXml round-trip the same seven
' attributes by name. The shared Save hands the object to the provider's LogMerge store. The
' instance Save does the same and then copies the returned id back into LogMergeId.
Imports System.Xml
Imports System.Data.SqlClient
Imports System.Text
Imports GartaNia.Fundamentals.Enums

Namespace Model.Log
	Public Class LogMerge
		Inherits GartaNiaObject

		''' <summary>
		''' The kind is serialized as its integer value: ToXml writes CInt(Type) and FromXml assigns
		''' the integer back, so renumbering these members changes how stored XML is read.
		''' </summary>
		Public Enum MergeType
			OldMerge = 0
			NewMerge = 1
		End Enum


		''' <summary>
		''' Private, so callers must go through Create or FromXml.
		''' </summary>
		Private Sub New(ByVal provider As Provider)
			MyBase.New(provider)
		End Sub
		Public Shared Function Create(ByVal provider As Provider) As LogMerge
			If provider Is Nothing Then
				Throw New ArgumentNullException("provider")
			End If

			Return New LogMerge(provider)
		End Function
		Private _LogMergeId As Integer
		Public Property LogMergeId() As Integer
			Get
				Return Me._LogMergeId
			End Get
			Set(ByVal value As Integer)
				Me._LogMergeId = value
			End Set
		End Property

		Private _UserId As Integer
		Public Property UserId() As Integer
			Get
				Return Me._UserId
			End Get
			Set(ByVal value As Integer)
				Me._UserId = value
			End Set
		End Property
		Private _MergeTime As DateTime
		Public Property MergeTime() As DateTime
			Get
				Return Me._MergeTime
			End Get
			Set(ByVal value As DateTime)
				Me._MergeTime = value
			End Set
		End Property

		''' <summary>
		''' Local-time view of MergeTime; the setter converts to universal time, so MergeTime stays
		''' in UTC however it is set through this property.
		''' </summary>
		Public Property MergeTime_LocalTime() As DateTime
			Get
				Return Me.MergeTime.ToLocalTime
			End Get
			Set(ByVal value As DateTime)
				Me.MergeTime = value.ToUniversalTime
			End Set
		End Property

		Private _Type As MergeType
		Public Property Type() As MergeType
			Get
				Return Me._Type
			End Get
			Set(ByVal value As MergeType)
				Me._Type = value
			End Set
		End Property

		Private _DocumentData As String
		Public Property DocumentData() As String
			Get
				Return Me._DocumentData
			End Get
			Set(ByVal value As String)
				Me._DocumentData = value
			End Set
		End Property
		Private _FileData As String
		Public Property FileData() As String
			Get
				Return Me._FileData
			End Get
			Set(ByVal value As String)
				Me._FileData = value
			End Set
		End Property

		Private _Fields As String
		Public Property Fields() As String
			Get
				Return Me._Fields
			End Get
			Set(ByVal value As String)
				Me._Fields = value
			End Set
		End Property

		''' <summary>
		''' The attribute names written here must match the ones FromXml reads, or values are lost
		''' on the round trip.
		''' </summary>
		Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
			Dim currentElement As XmlElement = MyBase.ToXml(parentElement)

			SetAttribute(currentElement, "logMergeId", Me.LogMergeId)
			SetAttribute(currentElement, "userId", Me.UserId)
			SetAttribute(currentElement, "mergeTime", Me.MergeTime)
			SetAttribute(currentElement, "type", CInt(Me.Type))
			SetAttribute(currentElement, "documentData", Me.DocumentData)
			SetAttribute(currentElement, "fileData", Me.FileData)
			SetAttribute(currentElement, "fields", Me.Fields)

			Return currentElement
		End Function
		''' <summary>
		''' The element's tag must equal the class name, LogMerge; otherwise an ArgumentException
		''' names the expected and actual tags.
		''' </summary>
		Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As LogMerge
			If Not (currentElement.Name = GetType(LogMerge).Name) Then
				Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(LogMerge).Name, currentElement.Name))
			End If

			Return New LogMerge(provider) With _
					{.LogMergeId = SerializableObject.GetInteger(currentElement, "logMergeId"),
					.UserId = SerializableObject.GetInteger(currentElement, "userId"),
					.MergeTime = SerializableObject.GetDate(currentElement, "mergeTime"),
					.Type = SerializableObject.GetInteger(currentElement, "type"), _
					.DocumentData = SerializableObject.GetString(currentElement, "documentData"),
					.FileData = SerializableObject.GetString(currentElement, "fileData"),
					.Fields = SerializableObject.GetString(currentElement, "fields")}
		End Function

		Public Overrides Sub Reload()

		End Sub

		''' <summary>
		''' Returns the store's result unchanged and does not copy it into logMerge.LogMergeId,
		''' unlike the instance Save.
		''' </summary>
		Public Shared Function Save(ByVal provider As Provider, ByVal logMerge As LogMerge) As Integer
			If provider Is Nothing Then
				Throw New ArgumentNullException("provider")
			End If

			Return provider.LogMerge.Save(logMerge)
		End Function
		Public Function Save() As Integer
			Dim result As Integer = Me.Provider.LogMerge.Save(Me)
			' A result of -1 is not taken as an id, so LogMergeId keeps its previous value in that
			' case; any other result becomes the new id.
			If Not result = -1 Then
				Me.LogMergeId = result
			End If
			Return result
		End Function
	End Class
End Namespace
