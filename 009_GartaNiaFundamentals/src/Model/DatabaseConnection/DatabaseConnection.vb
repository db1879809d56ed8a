Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.DatabaseConnection
	''' <summary>
	''' A saved database connection that the provider stores and uses to run lookup queries. Its
	''' settings round-trip through XML attributes read and written by name.
	''' </summary>
	Public Class DatabaseConnection
		Inherits GartaNiaObject

#Region "Properties"

		Private _ConnectionId As Integer
		Private _Name As String
		Private _ConnectionType As Integer
		Private _Server As String
		Private _Database As String
		Private _User As String
		Private _Password As String
		Private _Created As Date
		Private _CreatedBy As Integer
		Private _LastEdited As Date
		Private _LastEditedBy As Integer
		Private _CreatedByUserName As String
		Private _LastEditedByUserName As String

#End Region

		''' <summary>
		''' Upper lengths for the text fields. The stored password form has its own limit of 250,
		''' next to the 50 allowed for the typed value.
		''' </summary>
		Public Const NAME_MAX_LENGTH As Integer = 50
		Public Const SERVER_MAX_LENGTH As Integer = 50
		Public Const DATABASE_MAX_LENGTH As Integer = 50
		Public Const USER_MAX_LENGTH As Integer = 50
		Public Const PASSWORD_ENCRYPTED_MAX_LENGTH As Integer = 250
		Public Const PASSWORD_MAX_LENGTH As Integer = 50

#Region "Methods"

		''' <exclude />
		Friend Sub New(ByVal provider As Provider)
			MyBase.New(provider)
		End Sub

		''' <exclude />
		Public Shared Function Create(ByVal provider As Provider) As DatabaseConnection
			Return New DatabaseConnection(provider)
		End Function

		''' <exclude />
		Public Overrides Sub Reload()
			'Not supported.
		End Sub

		''' <summary>
		''' Get the Id of the DatabaseConnection
		''' </summary>
		Public Property ConnectionId() As Integer
			Get
				Return _ConnectionId
			End Get
			Set(ByVal value As Integer)
				_ConnectionId = value
			End Set
		End Property

		''' <summary>
		''' Get the name of the DatabaseConnection
		''' </summary>
		Public Property Name() As String
			Get
				Return _Name
			End Get
			Set(ByVal value As String)
				_Name = value
			End Set
		End Property

		''' <summary>
		''' Get the connection type
		''' </summary>
		Public Property ConnectionType() As Integer
			Get
				Return _ConnectionType
			End Get
			Set(ByVal value As Integer)
				_ConnectionType = value
			End Set
		End Property

		''' <summary>
		''' Get the server of the DatabaseConnection
		''' </summary>
		Public Property Server() As String
			Get
				Return _Server
			End Get
			Set(ByVal value As String)
				_Server = value
			End Set
		End Property

		''' <summary>
		''' Get the database of the DatabaseConnection
		''' </summary>
		Public Property Database() As String
			Get
				Return _Database
			End Get
			Set(ByVal value As String)
				_Database = value
			End Set
		End Property

		''' <summary>
		''' Get the user of the DatabaseConnection
		''' </summary>
		Public Property User() As String
			Get
				Return _User
			End Get
			Set(ByVal value As String)
				_User = value
			End Set
		End Property

		''' <summary>
		''' Get the password of the DatabaseConnection
		''' </summary>
		Public Property Password() As String
			Get
				Return _Password
			End Get
			Set(ByVal value As String)
				_Password = value
			End Set
		End Property

		''' <summary>
		''' Get the created datetime
		''' </summary>
		Public Property Created() As Date
			Get
				Return _Created
			End Get
			Set(ByVal value As Date)
				_Created = value
			End Set
		End Property

		''' <summary>
		''' Get the created by userId
		''' </summary>
		Public Property CreatedBy() As Integer
			Get
				Return _CreatedBy
			End Get
			Set(ByVal value As Integer)
				_CreatedBy = value
			End Set
		End Property

		''' <summary>
		''' Get the lastedited datetime
		''' </summary>
		Public Property LastEdited() As Date
			Get
				Return _LastEdited
			End Get
			Set(ByVal value As Date)
				_LastEdited = value
			End Set
		End Property

		''' <summary>
		''' Get the lastedited by userId
		''' </summary>
		Public Property LastEditedBy() As Integer
			Get
				Return _LastEditedBy
			End Get
			Set(ByVal value As Integer)
				_LastEditedBy = value
			End Set
		End Property

		''' <summary>
		''' Get or set the user username which created this DatabaseConnection
		''' </summary>
		Public Property CreatedByUserName() As String
			Get
				Return _CreatedByUserName
			End Get
			Set(ByVal value As String)
				_CreatedByUserName = value
			End Set
		End Property

		''' <summary>
		''' Get or set the user username which last edited this DatabaseConnection
		''' </summary>
		Public Property LastEditedByUserName() As String
			Get
				Return _LastEditedByUserName
			End Get
			Set(ByVal value As String)
				_LastEditedByUserName = value
			End Set
		End Property

		''' <summary>
		''' Get the connectionstring of the DatabaseConnection
		'''  that can be directly used with sqlclient.
		''' </summary>
		Public ReadOnly Property ConnectionString() As String
			Get
				' Values are quoted as needed into semicolon-separated key=value pairs. For
				' example, Server "srv", User "u", Password "p" and Database "db" give "Data
				' Source=srv;Initial Catalog=db;User ID=u;Password=p".
				Dim builder As New System.Data.SqlClient.SqlConnectionStringBuilder()
				builder.DataSource = If(Server, String.Empty)
				builder.UserID = If(User, String.Empty)
				builder.Password = If(Password, String.Empty)
				builder.InitialCatalog = If(Me.Database, String.Empty)
				Return builder.ConnectionString
			End Get
		End Property

		''' <summary>
		''' Serialize the DatabaseConnection
		''' </summary>
		''' <param name="parentElement">The parentElement in the xmldocument.</param>
		''' <returns>
		''' Return the XmlElement representation of an DatabaseConnection within the 
		''' given XmlDocument.
		''' </returns>
		Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
			' The base element is created first and the attributes are added to it. FromXml reads
			' them by name, so their order here does not matter.
			Dim xmlElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)
			SetAttribute(xmlElement, "connectionId", Me.ConnectionId)
			SetAttribute(xmlElement, "name", Me.Name)
			SetAttribute(xmlElement, "connectionType", Me.ConnectionType)
			SetAttribute(xmlElement, "database", Me.Database)
			SetAttribute(xmlElement, "server", Me.Server)
			SetAttribute(xmlElement, "user", Me.User)
			SetAttribute(xmlElement, "password", Me.Password)
			SetAttribute(xmlElement, "created", Me.Created)
			SetAttribute(xmlElement, "createdBy", Me.CreatedBy)
			SetAttribute(xmlElement, "lastEdited", Me.LastEdited)
			SetAttribute(xmlElement, "lastEditedBy", Me.LastEditedBy)
			SetAttribute(xmlElement, "createdByUserName", Me.CreatedByUserName)
			SetAttribute(xmlElement, "lastEditedByUserName", Me.LastEditedByUserName)
			Return xmlElement
		End Function

		''' <exclude />
		Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As DatabaseConnection
			' The element must carry the class name as its tag, otherwise ArgumentException is
			' thrown. Renaming the class changes the tag that is expected.
			If Not currentElement.Name = GetType(DatabaseConnection).Name Then Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(DatabaseConnection).Name, currentElement.Name))
			Dim item As New DatabaseConnection(provider)
			' Every attribute that ToXml writes is read back here. A field added to one method
			' must be added to the other as well.
			item.ConnectionId = GetInteger(currentElement, "connectionId")
			item.Name = GetString(currentElement, "name")
			item.ConnectionType = GetInteger(currentElement, "connectionType")
			item.Database = GetString(currentElement, "database")
			item.Server = GetString(currentElement, "server")
			item.User = GetString(currentElement, "user")
			item.Password = GetString(currentElement, "password")
			item.Created = GetDate(currentElement, "created")
			item.CreatedBy = GetInteger(currentElement, "createdBy")
			item.LastEdited = GetDate(currentElement, "lastEdited")
			item.LastEditedBy = GetInteger(currentElement, "lastEditedBy")
			item.LastEditedByUserName = GetString(currentElement, "lastEditedByUserName")
			item.CreatedByUserName = GetString(currentElement, "createdByUserName")

			Return item
		End Function

		''' <summary>
		''' Save the DatabaseConnection.
		''' </summary>
		''' <param name="Provider">The entry point to all business object functionalities.</param>
		''' <param name="connection">The DatabaseConnection that needs to be saved in the data store</param>
		''' <returns>The ConnectionId of the DatabaseConnection that was saved in the data store.</returns>
		Public Shared Function Save(ByVal Provider As Provider, ByVal connection As DatabaseConnection) As Integer
			' The shared helpers below only forward to provider.DatabaseConnection. None of them
			' checks provider first, so passing Nothing raises NullReferenceException.
			Return Provider.DatabaseConnection.Save(connection)
		End Function

		''' <summary>
		''' Load all DatabaseConnections.
		''' </summary>
		''' <param name="provider">The entry point to all business object functionalities.</param>
		''' <returns>All DatabaseConnections.</returns>
		Public Shared Function LoadAll(ByVal provider As Provider) As GartaNiaObjectList(Of DatabaseConnection)
			Return provider.DatabaseConnection.LoadAll()
		End Function

		''' <summary>
		''' Load a single DatabaseConnection
		''' </summary>
		''' <param name="provider">The entry point to all business object functionalities.</param>
		''' <param name="connectionId">The connectionId of the requested DatabaseConnection.</param>
		''' <returns>The DatabaseConnection with the requested connectionId, or null when not existing.</returns>
		Public Shared Function LoadById(ByVal provider As Provider, ByVal connectionId As Integer) As DatabaseConnection
			Return provider.DatabaseConnection.LoadById(connectionId)
		End Function

		''' <summary>
		''' Test a DatabaseConnection
		''' </summary>
		''' <param name="provider">The entry point to all business object functionalities.</param>
		''' <param name="dbConnection">The DatabaseConnection that needs to be tested</param>
		''' <returns>An empty string if test successed or the error message</returns>
		Public Shared Function TestConnection(ByVal provider As Provider, ByVal dbConnection As DatabaseConnection) As String
			Return provider.DatabaseConnection.TestConnection(dbConnection)
		End Function

		''' <summary>
		''' Delete a DatabaseConnection
		''' </summary>
		''' <param name="provider">The entry point to all business object functionalities.</param>
		''' <param name="connectionId">The connectionId of the DatabaseConnection to delete.</param>
		Public Shared Sub Delete(ByVal provider As Provider, ByVal connectionId As Integer)
			provider.DatabaseConnection.Delete(connectionId)
		End Sub

		''' <summary>
		''' Runs queryString through the given connection and passes columnCount to the provider
		''' unchanged. The result type holds either rows or an ExceptionMessage.
		''' </summary>
		Public Shared Function ExecuteQuery(ByVal provider As Provider, ByVal connection As DatabaseConnection, ByVal queryString As String, ByVal columnCount As Integer) As QueryResultItem
			Return provider.DatabaseConnection.ExecuteQuery(connection, queryString, columnCount)
		End Function

		''' <summary>
		''' Anything that shows this object as text shows its Name. The text is Nothing while Name
		''' is unset.
		''' </summary>
		Public Overrides Function ToString() As String
			Return Name
		End Function

#End Region

	End Class
End Namespace
