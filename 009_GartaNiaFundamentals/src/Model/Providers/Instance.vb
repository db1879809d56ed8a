Imports GartaNia.Fundamentals.Enums
Imports System.Xml

Namespace Model.Providers
	''' <summary>
	''' Abstract store for instances. Save and LoadAll each take addGartaniaMasterPrefix, but the
	''' name and computer lookups take no such switch. The server port comes back as a String.
	''' </summary>
	Public MustInherit Class Instance
		Inherits ProviderBase(Of Model.Instance)

#Region "Methodes"

		''' <summary>
		''' SavesThe current instance settings
		''' </summary>
		''' <param name="instance">The instance to save</param>
		''' <param name="addGartaniaMasterPrefix">True if the loadByNam method should have the database prefix added to the name</param>
		''' <returns>True if succesfull</returns>
		Public MustOverride Function Save(instance As Model.Instance, addGartaniaMasterPrefix As Boolean) As Integer

		''' <summary>
		''' Returns a <see cref="GartaNiaObjectList(Of Instance)">GartaNiaOBjectList</see> of all instances found
		''' </summary>
		''' <returns>A <see cref="GartaNiaObjectList(Of Instances)">documentnote object list</see> instances</returns>
		Public MustOverride Function LoadAll(addGartaniaMasterPrefix As Boolean) As GartaNiaObjectList(Of Model.Instance)

		''' <summary>
		''' Returns a single instance based on a database name
		''' </summary>
		''' <param name="databaseName">The name of the db to return the instance for</param>
		''' <returns>An <see cref="DataBaseName(Of Instances)">instance</see></returns>
		Public MustOverride Function LoadByDatabaseName(databaseName As String) As Model.Instance

		''' <summary>
		''' Returns a gartaniacview instance based on a computer name
		''' This is based on the autorun customer value in the current solution.dat
		''' </summary>
		''' <param name="computerName">The name of the computer to get instances from</param>
		''' <returns>An <see cref="DataBaseName(Of Instances)">instance</see></returns>
		Public MustOverride Function LoadByComputerName(computerName As String) As GartaNiaObjectList(Of Model.Instance)

		''' <summary>
		''' The master password(pas) is fetched from the current solution.dat  file
		''' </summary>
		''' <returns>The password in plain text</returns>
		Public MustOverride Function LoadMasterPassword() As String

		''' <summary>
		''' Gets the server name of the current instance of GartaNia based on the current solution.dat
		''' </summary>
		Public MustOverride Function GetServerName() As String

		''' <summary>
		''' Gets the backup server port
		''' </summary>
		Public MustOverride Function LoadServerPort() As String

#End Region

#Region "Constructor and methods"

		Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub

		''' <summary>
		''' Rebuilding is left to the model's shared FromXml, which receives the owning Provider.
		''' </summary>
		Overrides Function FromXml(currentElement As XmlElement) As Model.Instance
			Return Model.Instance.FromXml(Me.Provider, currentElement)
		End Function
#End Region

	End Class
End Namespace
