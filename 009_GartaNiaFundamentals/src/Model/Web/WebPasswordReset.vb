Imports System.Xml

Namespace Model.Web

	''' <summary>
	''' A password-reset request. Create only builds the object in memory, and the provider is first
	''' called on Save, which writes the returned id back.
	''' </summary>
	Public Class WebPasswordReset
		Inherits GartaNiaObject

#Region " Constructor & Create method"

		''' <summary>
		''' This constructor is used to instance a WebPasswordReset object
		''' </summary>
		Friend Sub New(ByVal provider As Model.Provider)
			MyBase.New(provider)
		End Sub

		''' <summary>
		''' This function use to create a instance and a new database record for a WebPasswordReset
		''' </summary>
		''' <returns>Instance representing the newly created database record.</returns>
		Public Shared Function Create(ByVal provider As Model.Provider) As WebPasswordReset
			' Checked here so a missing provider fails with the argument name rather than a null
			' reference inside the call.
			If provider Is Nothing Then
				Throw New ArgumentNullException("provider")
			End If
			Dim newWebPasswordReset As New WebPasswordReset(provider)
			Return newWebPasswordReset
		End Function

#End Region

		'CoverageExclude
		Public Overrides Sub Reload()
		End Sub
		'CoverageInclude

#Region " Public Shared Functions "

  ''' <summary>
  ''' This function loads a specific WebPasswordReset by token.
  ''' </summary>
		Public Shared Function LoadByToken(ByVal provider As Model.Provider, ByVal token As String) As WebPasswordReset
			If provider Is Nothing Then
				Throw New ArgumentNullException("provider")
			End If
			Return provider.WebPasswordReset.LoadByToken(token)
		End Function

		''' <summary>
		''' This function loads a specific WebPasswordReset by id.
		''' </summary>
		Public Shared Function LoadById(ByVal provider As Model.Provider, ByVal webPasswordResetId As Integer) As WebPasswordReset
			If provider Is Nothing Then
				Throw New ArgumentNullException("provider")
			End If
			Return provider.WebPasswordReset.LoadById(webPasswordResetId)
		End Function

		''' <summary>
		''' This function loads all WebPasswordReset
		''' </summary>
		''' <returns>List of loaded WebPasswordReset</returns>
		Public Shared Function LoadAll(ByVal provider As Model.Provider) As GartaNiaObjectList(Of WebPasswordReset)
			If provider Is Nothing Then
				Throw New ArgumentNullException("provider")
			End If
			Return provider.WebPasswordReset.LoadAll()
		End Function

		''' <summary>
		''' This function deletes a WebPasswordReset given its by id.
		''' </summary>
		Public Shared Sub Delete(ByVal provider As Model.Provider, ByVal webPasswordResetId As Integer)
			If provider Is Nothing Then
				Throw New ArgumentNullException("provider")
			End If
			provider.WebPasswordReset.Delete(webPasswordResetId)
		End Sub


		''' <summary>
		''' will save all data
		''' </summary>
		''' <returns>Returns and Sets the ID of the WebPasswordReset</returns>
		Public Shared Function Save(ByVal provider As Model.Provider, ByVal webPasswordReset As WebPasswordReset) As Integer
			If provider Is Nothing Then
				Throw New ArgumentNullException("provider")
			End If
			Return provider.WebPasswordReset.Save(webPasswordReset)
		End Function

#End Region


		''' <summary>
		''' Will save all data into current WebPasswordReset
		''' </summary>
		Public Sub Save()
			' The provider's return value replaces the id, so after Save this object carries the
			' id used by LoadById and Delete.
			WebPasswordResetId = Provider.WebPasswordReset.Save(CType(Me, WebPasswordReset))
		End Sub

		Public Property WebPasswordResetId As Integer

    Public Property UserId As Integer

    Public Property State As WebPasswordResetState

    Public Property Created As DateTime

#Region " Account Property"

  ''' <summary>
  ''' Specifies the maximum length of the Account value.
  ''' </summary>
  Public Const AccountMaxLength As Integer = 50

  ''' <summary>
  ''' The setter does not check AccountMaxLength; keeping Account within 50 characters is up to the
  ''' caller.
  ''' </summary>
  Private _Account As String

  Public Property Account As String
    Get
      Return _Account
    End Get
    Set(ByVal value As String)
      _Account = value
    End Set
  End Property

#End Region

#Region " Domain Property"

  ''' <summary>
  ''' Specifies the maximum length of the Domain value.
  ''' </summary>
  Public Const DomainMaxLength As Integer = 50

  ''' <summary>
  ''' The setter does not check DomainMaxLength; keeping Domain within 50 characters is up to the
  ''' caller.
  ''' </summary>
  Private _Domain As String

  Public Property Domain As String
    Get
      Return _Domain
    End Get
    Set(ByVal value As String)
      _Domain = value
    End Set
  End Property

#End Region

    Public Property Token As String

    Public Property VisitedOn As DateTime

    Public Property PasswordResetOn As DateTime

#Region " Serialization "

    ''' <summary>
    ''' Exports the contents of current WebPasswordReset to XML Serialization
    ''' </summary>
    ''' <returns>XmlElement containing the serialized WebPasswordReset object.</returns>
    Public Overrides Function ToXml(ByVal parentElement As XmlElement) As XmlElement

      Dim element As XmlElement = MyBase.ToXml(parentElement)

      SetAttribute(element, "webPasswordResetId", Me.WebPasswordResetId)
      SetAttribute(element, "userId", Me.UserId)
      SetAttribute(element, "account", Me.Account)
      SetAttribute(element, "domain", Me.Domain)
      SetAttribute(element, "token", Me.Token)
      SetAttribute(element, "created", Me.Created)
      ' State is written as its integer value and cast back in FromXml, so renumbering
      ' WebPasswordResetState changes the meaning of existing XML.
      SetAttribute(element, "state", CInt(Me.State))
      SetAttribute(element, "visitedOn", Me.VisitedOn)
      ' The attribute is named "resetOn", not after the property; FromXml reads the same name, so
      ' rename both together.
      SetAttribute(element, "resetOn", Me.PasswordResetOn)

      Return element
    End Function

    ''' <summary>
    ''' Creates and initializes an WebPasswordReset object from its XML serialization.
    ''' </summary>
    ''' <returns>Instance of WebPasswordReset initialized from Xml Element.</returns>
    Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As XmlElement) As WebPasswordReset

      ' Rejects any element whose name is not exactly the class name, before any attribute is
      ' read.
      If currentElement.Name <> GetType(WebPasswordReset).Name Then
        Throw New ArgumentException($"The tag name of the current element in the XML is not correct. Expected: {GetType(WebPasswordReset).Name}. Was {currentElement.Name}.")
      End If

      Dim newWebPasswordReset As New WebPasswordReset(provider)

      With newWebPasswordReset
        .WebPasswordResetId = GetInteger(currentElement, "webPasswordResetId")
        .UserId = GetInteger(currentElement, "userId")
        .Account = GetString(currentElement, "account")
        .Domain = GetString(currentElement, "domain")
        .Token = GetString(currentElement, "token")
        ' CType does not check the number, so a value with no matching member becomes an undefined
        ' enum value.
        .State = CType(GetInteger(currentElement, "state"), WebPasswordResetState)
        .Created = GetDate(currentElement, "created")
        .VisitedOn = GetDate(currentElement, "visitedOn")
        .PasswordResetOn = GetDate(currentElement, "resetOn")
      End With

      Return newWebPasswordReset

    End Function

#End Region

  End Class

End Namespace
