' Reads web service call parameters from an XML string and returns them by name in typed form. The
' Request constructor collects the name and value attributes of every param element into a
' NameValueCollection. Each getter then looks up the name, throws ArgumentException naming the
' parameter when it is absent, and converts the text. ServerException wraps an ExceptionObject so
' that its message surfaces as an ordinary exception.
Imports Database
Imports System.IO
Imports System.Xml
Imports System.Collections.Specialized

Namespace WebService

	Partial Public Class ServerException
		Inherits Exception

		Dim _serverException As Objects.ExceptionObject
		Public Property cpn() As Objects.ExceptionObject
			Get
				Return _serverException
			End Get
			Set(ByVal value As Objects.ExceptionObject)
				_serverException = value
			End Set
		End Property

		''' <summary>
		''' serverException must not be Nothing, because its Message is read before the field is
		''' set.
		''' </summary>
		Public Sub New(ByVal serverException As Objects.ExceptionObject)
			MyBase.New(serverException.Message)
			Me._serverException = serverException
		End Sub

	End Class

	Public Class Request

		Private Parameters As New NameValueCollection

		Public Sub New(ByVal xml As String)
			MyBase.New()
			' An empty string gives a Request with no parameters, so Contains returns False and
			' every other getter throws; a Nothing string throws on Length.
			If xml.Length = 0 Then
				Return
			End If
			Dim sr As New StringReader(xml)
			Dim xtr As New XmlTextReader(sr)
			' With no resolver, external DTDs and entities named in the XML are not fetched.
			xtr.XmlResolver = Nothing
			While xtr.Read()
				If xtr.Name = "param" Then
					' The indexer replaces any earlier value, so with two params named id the
					' later one wins. A param without a value attribute stores Nothing and is then
					' treated as missing.
					Parameters(xtr.GetAttribute("name")) = xtr.GetAttribute("value")
				End If
			End While
		End Sub

		Public Function GetString(ByVal name As String) As String
			' A NameValueCollection created with its default constructor compares keys ignoring
			' case, so lookups match whatever case the param name was sent in.
			If Me.Parameters(name.ToLower) Is Nothing Then
				Throw New ArgumentException("Missing argument in web service call.", name)
			End If
			Return Parameters(name.ToLower)
		End Function

		Public Function GetByteArray(ByVal name As String) As Byte()
			Return System.Convert.FromBase64String(GetString(name))
		End Function

		Public Function GetInteger(ByVal name As String) As Integer
			If Me.Parameters(name.ToLower) Is Nothing Then
				Throw New ArgumentException("Missing argument in web service call.", name)
			End If
			Return GartaNia.Fundamentals.General.Empty2Int(Me.Parameters(name.ToLower), 0)
		End Function

		Public Function GetLong(ByVal name As String) As Long
			If Me.Parameters(name.ToLower) Is Nothing Then
				Throw New ArgumentException("Missing argument in web service call.", name)
			End If
			Return Global.GartaNia.Fundamentals.Database.General.Empty2Long(Me.Parameters(name.ToLower), 0)

		End Function

		Public Function GetDateTime(ByVal name As String) As Date
			If Me.Parameters(name.ToLower) Is Nothing Then
				Throw New ArgumentException("Missing argument in web service call.", name)
			End If
			Return Global.GartaNia.Fundamentals.Database.General.Empty2DateTime(Me.Parameters(name.ToLower), DateTime.MinValue)
		End Function

		Public Function Contains(ByVal name As String) As Boolean
			Return Not Me.Parameters.Get(name.ToLower) Is Nothing
		End Function
		Public Function GetDouble(ByVal name As String) As Double
			If Me.Parameters(name.ToLower) Is Nothing Then
				Throw New ArgumentException("Missing argument in web service call.", name)
			End If
			Return GartaNia.Fundamentals.General.Empty2Dbl(Me.Parameters(name.ToLower), 0.0R)
		End Function

		Public Function GetBoolean(ByVal name As String) As Boolean
			If Me.Parameters(name.ToLower) Is Nothing Then
				Throw New ArgumentException("Missing argument in web service call.", name)
			End If
			Return GartaNia.Fundamentals.General.Empty2Bool(Me.Parameters(name.ToLower), False)
		End Function

		Public Function GetXml(ByVal name As String) As XmlTextReader
			Dim xtr As XmlTextReader
			If Me.Parameters(name.ToLower) Is Nothing Then
				Throw New ArgumentException("Missing argument in web service call.", name)
			End If
			' Wrapping the value in a root element lets a fragment with several top-level elements
			' be read as one document; the caller owns the returned reader and should close it.
			Dim sr As New StringReader("<root>" + Me.Parameters(name.ToLower) + "</root>")
			xtr = New XmlTextReader(sr)
			xtr.XmlResolver = Nothing
			Return xtr
		End Function

		Public Function GetXmlElement(ByVal name As String) As XmlElement
			Dim resultElement As XmlElement
			Dim document As XmlDocument
			If Me.Parameters(name.ToLower) Is Nothing Then
				Throw New ArgumentException("Missing argument in web service call.", name)
			End If
			document = New XmlDocument
			document.XmlResolver = Nothing
			document.LoadXml(Me.Parameters(name.ToLower))
			' The value is expected as an object element wrapping the real element:
			' "<object><User/></object>" yields the User element, but if the first child is text
			' or a comment, TryCast gives Nothing.
			Dim gartaNiaDocumentXml As XmlElement = TryCast(document.SelectSingleNode("object"), XmlElement)
			If Not gartaNiaDocumentXml Is Nothing AndAlso gartaNiaDocumentXml.HasChildNodes AndAlso gartaNiaDocumentXml.ChildNodes.Count > 0 Then
				resultElement = TryCast(gartaNiaDocumentXml.ChildNodes(0), XmlElement)
			Else
				'somehow a invalid xml-string is given as parameter, maybe a malicious attack. Just get the xml.
				resultElement = TryCast(document.SelectSingleNode("/*"), XmlElement)
			End If
			Return resultElement
		End Function

	End Class

End Namespace
