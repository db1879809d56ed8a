Imports GartaNia.Fundamentals.Model.Providers.WebService
Imports System.Xml

Namespace Model.Agenda
	''' <summary>
	''' Represents a specific function for a person related to a particular agenda.
	''' </summary>
	''' <remarks></remarks>
	Public Class AgendaFunction
		Inherits GartaNiaObject

#Region "Fields"

		Private _Id As Integer
		''' <summary>
		''' Not enforced here: the Name setter stores any length, so callers must check against this
		''' limit before saving.
		''' </summary>
		Public Const NameMaxLength As Integer = 100
		Private _Name As String
		Private _IsLocalFunction As Boolean = False

#End Region

#Region "Constructors and Factory Methods"

		''' <summary>
		''' Initializes a new instance of the <see cref="AgendaFunction" /> class.
		''' </summary>
		''' <param name="provider">The provider used to load referenced objects.</param>
		''' <remarks></remarks>
		Friend Sub New(ByVal provider As Provider)
			MyBase.New(provider)
		End Sub

		''' <summary>
		''' Creates a new instance of the <see cref="AgendaFunction" /> class.
		''' </summary>
		''' <param name="provider">The provider used to load referenced objects.</param>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Shared Function Create(ByVal provider As Provider) As AgendaFunction

			If provider Is Nothing Then Throw New ArgumentNullException("provider")

			Return New AgendaFunction(provider)

		End Function

#End Region

#Region "Properties"

		''' <summary>
		''' Gets or sets the unique identifier.
		''' </summary>
		''' <value>The unique identifier.</value>
		''' <remarks></remarks>
		Public Property Id() As Integer
			Get
				Return _Id
			End Get
			Set(ByVal value As Integer)
				_Id = value
			End Set
		End Property

		''' <summary>
		''' Only an Id of exactly 0 marks an unsaved object. Negative ids count as existing here,
		''' though the instance Delete ignores them.
		''' </summary>
		Public Overrides ReadOnly Property IsNewObject() As Boolean
			Get
				Return (Id = 0)
			End Get
		End Property

		''' <summary>
		''' Gets or sets the name of the function.
		''' </summary>
		''' <value></value>
		''' <remarks></remarks>
		Public Property Name() As String
			Get
				Return _Name
			End Get
			Set(ByVal value As String)
				_Name = value
			End Set
		End Property

		''' <summary>
		''' Gets the Display name.
		''' </summary>
		''' <value></value>
		''' <remarks></remarks>
		Public ReadOnly Property DisplayName() As String
			Get
				' Uses Label.GetLabel with Name as the key. ToString returns this value, so lists
				' show the label rather than the raw Name.
				Return Fundamentals.Label.GetLabel(Me.Name, Me.Provider)
			End Get
		End Property

		''' <summary>
		''' Gets or sets the is local function.
		''' </summary>
		''' <value>OBS: this property is not persisted and is not illegible for changes</value>
		Public Property IsLocalFunction() As Boolean
			Get
				Return _IsLocalFunction
			End Get
			Set(ByVal value As Boolean)
				_IsLocalFunction = value
			End Set
		End Property
#End Region

#Region "XML"

		''' <summary>
		''' Creates a new <see cref="XmlElement" /> and appends this object to the <paramref name="parentElement" />.
		''' </summary>
		''' <param name="parentElement">The <see cref="XmlElement" /> to which this object is appended.</param>
		''' <returns>The created <see cref="XmlElement" />.</returns>
		''' <remarks></remarks>
		Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement

			Dim currentElement As XmlElement = MyBase.ToXml(parentElement)

			SetAttribute(currentElement, "id", Id)
			SetAttribute(currentElement, "name", Name)
			SetAttribute(currentElement, "isLocalFunction", IsLocalFunction)

			Return currentElement

		End Function

		''' <summary>
		''' Converts an XML element to a <see cref="AgendaFunction" /> object.
		''' </summary>
		''' <param name="provider">Represents the provider to be used by the new object.</param>
		''' <param name="currentElement">The current element to be converted to a new <see cref="AgendaFunction" /> object.</param>
		''' <returns>An AgendaFunction object generated from data of the current element.</returns>
		''' <remarks></remarks>
		Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As AgendaFunction

			' The tag name check is case-sensitive here, unlike the other agenda classes, so
			' "agendafunction" is rejected with an ArgumentException.
			If currentElement.Name <> GetType(AgendaFunction).Name Then
				Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(AgendaFunction).Name, currentElement.Name))
			End If

			Dim obj As New AgendaFunction(provider)
			With obj
				.Id = SerializableObject.GetInteger(currentElement, "id")
				.Name = SerializableObject.GetString(currentElement, "name")
				' Read only when present, so XML without the attribute leaves IsLocalFunction
				' False.
				If currentElement.Attributes("isLocalFunction") IsNot Nothing Then .IsLocalFunction = SerializableObject.GetBoolean(currentElement, "isLocalFunction")
			End With
			Return obj

		End Function

		''' <summary>
		''' Converts an XML element to a list of <see cref="AgendaFunction" /> objects.
		''' </summary>
		''' <param name="provider">Represents the provider to be used by the new objects.</param>
		''' <param name="currentElement">The current element to be converted to a list of <see cref="AgendaFunction" /> objects.</param>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Shared Function ListFromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As GartaNiaObjectList(Of AgendaFunction)

			Dim list As New GartaNiaObjectList(Of AgendaFunction)

			' Every child node must be an AgendaFunction element. A text or comment node fails the
			' XmlElement cast, and a child with another tag throws ArgumentException from FromXml.
			For Each child As XmlElement In currentElement.ChildNodes
				list.Add(FromXml(provider, child))
			Next

			' An empty result comes back as Nothing, not as an empty list; callers must test for
			' Nothing before using Count.
			If list.Count = 0 Then Return Nothing

			Return list

		End Function

#End Region

#Region "Clone"

		''' <summary>
		''' Creates a new object that is a copy of the current instance.
		''' </summary>
		''' <returns>A new object that is a copy of this instance.</returns>
		''' <remarks></remarks>
		Public Shadows Function Clone() As AgendaFunction
			' Shadows rather than Overrides, so a call through a GartaNiaObject reference runs the
			' base Clone and returns the base type.
			Return DirectCast(MyBase.Clone, AgendaFunction)
		End Function

#End Region

#Region "Methods Load/Save/Delete"

		''' <summary>
		''' Loads all agenda functions.
		''' </summary>
		''' <param name="provider">The provider used to load the functions.</param>
		''' <returns>A list containing all loaded objects.</returns>
		''' <remarks></remarks>
		Public Shared Function LoadAll(ByVal provider As Provider) As GartaNiaObjectList(Of AgendaFunction)

			If provider Is Nothing Then Throw New ArgumentNullException("provider")

			Return provider.AgendaFunction.LoadAll()

		End Function

		''' <summary>
		''' Loads an agenda function based on the <paramref name="functionId" /> provided.
		''' </summary>
		''' <param name="provider">The provider used to load the function.</param>
		''' <param name="functionId">Represents the id for the AgendaFunction object.</param>
		''' <returns>A <see cref="AgendaFunction" /> object based on the <paramref name="functionId" /> provided.</returns>
		''' <remarks></remarks>
		Public Shared Function LoadById(ByVal provider As Provider, ByVal functionId As Integer) As AgendaFunction

			If provider Is Nothing Then Throw New ArgumentNullException("provider")

			Return provider.AgendaFunction.LoadById(functionId)

		End Function

		''' <summary>
		''' Inserts or updates the <paramref name="agendaFunction" /> depending on the value of the <paramref name="agendaFunction" />'s Id property.  If this object is a new object, 
		''' i.e. the Id = 0, then a new function is created and Id is populated with the new unique identifier.  If this object is a function already existing in the database,
		''' then the database record will be updated with the values of this object.
		''' </summary>
		''' <param name="provider">The provider used to save the function.</param>
		''' <param name="agendaFunction">The function to be saved.</param>
		''' <returns>The unique id for the <paramref name="agendaFunction" /> being saved.</returns>
		Public Shared Function Save(ByVal provider As Provider, ByVal agendaFunction As AgendaFunction) As Integer

			If provider Is Nothing Then Throw New ArgumentNullException("provider")

			' The returned id is not written back to agendaFunction here; the instance Save
			' updates Id.
			Return provider.AgendaFunction.Save(agendaFunction)

		End Function

		''' <summary>
		''' Inserts or updates this object depending on the value of the object's Id property.  If this object is a new object, 
		''' i.e. the Id = 0, then a new function is created and Id is populated with the new unique identifier.  If this object is a function already existing in the database,
		''' then the database record will be updated with the values of this object.
		''' </summary>
		''' <returns>The unique id for this object.</returns>
		''' <remarks></remarks>
		Public Function Save() As Integer

			' Stores the returned id, so a zero-id object stops reporting IsNewObject once the
			' provider returns a non-zero id.
			Me.Id = Provider.AgendaFunction.Save(Me)
			Return Id

		End Function

		''' <summary>
		''' Deletes the <paramref name="functionId" />.
		''' </summary>
		''' <param name="provider">The provider used to delete the function.</param>
		''' <param name="functionId">The id of the function to delete.</param>
		''' <remarks></remarks>
		Public Shared Sub Delete(ByVal provider As Provider, ByVal functionId As Integer)

			provider.AgendaFunction.Delete(functionId)

		End Sub

		''' <summary>
		''' Deletes this object.
		''' </summary>
		Public Sub Delete()

			' Objects never saved (Id 0) or with a negative Id are skipped without calling the
			' provider.
			If Me.Id > 0 Then
				Provider.AgendaFunction.Delete(Id)
			End If

		End Sub

		''' <summary>
		''' Determines whether the value stored in this object is used in any process in the system where the 
		''' Function is referenced such as the user table, the agenda tables and the authorisation tables.
		''' </summary>
		''' <param name="provider">The provider used to load the function.</param>
		''' <param name="functionId">The tracking id for the function.</param>
		''' <returns><c>True</c> if the function is use, <c>False</c> otherwise</returns>
		''' <remarks></remarks>
		Public Shared Function InUse(ByVal provider As Provider, ByVal functionId As Integer) As Boolean

			If provider Is Nothing Then Throw New ArgumentNullException("provider")

			Return provider.AgendaFunction.InUse(functionId)

		End Function

		''' <summary>
		''' Checks whether there is another function with the same name as the function with the id provided.
		''' If the id provided is less than or equal to 0 then a new function was added and the name provided is checked.
		''' In both cases a boolean value consisting whether or not the name is available is returned.
		''' </summary>
		''' <param name="provider">The provider used to perform the check.</param>
		''' <param name="functionId">
		''' If a value greater than 0 then the name referring to the function with the id provided is checked.
		''' If a value less than or equal to 0 then the name referring to a new function is checked.
		''' </param>
		''' <param name="name">The name to be checked.</param>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Shared Function CheckName(ByVal provider As Provider, ByVal functionId As Integer, ByVal name As String) As Boolean

			If provider Is Nothing Then Throw New ArgumentNullException("provider")

			Return provider.AgendaFunction.CheckName(functionId, name)

		End Function

#End Region

#Region "IObjectBase"

		Public Overrides Function ToString() As String
			Return DisplayName
		End Function
#End Region

	End Class
End Namespace
