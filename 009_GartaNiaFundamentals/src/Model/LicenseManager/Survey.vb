' Holds one survey prompt record (version, message, link, three button captions, country and an
' enabled flag) and sends loading, saving, deleting and shown-tracking to the Survey part of a
' Provider. Instances come from Create, FromXml or the provider. The Friend constructor seeds the
' three captions with their defaults and CountryId with 0. Validation is a separate shared check
' that lists empty fields; Save does not call it, so a caller that wants the check must run it
' first. ToXml and FromXml form a pair: the attribute names written by one are the ones read back
' by the other, so renaming one side breaks round-tripping.
Imports System
Imports System.Xml
Imports Microsoft.VisualBasic

Namespace Model.LicenseManager

    ''' <summary>
    ''' Generated entity class for the table 'Survey'
    ''' </summary>
    Public Class Survey
        Inherits GartaNiaObject

        Public Const ALL_VERSIONS As String = "All versions"

        ''' <summary>
        ''' Creates a new instance of the Survey class.
        ''' </summary>
        Friend Sub New(provider As Provider)
            MyBase.New(provider)
            ' CountryId starts at 0, which Validation rejects because it requires a value above 0,
            ' so a new survey must be given a country before it passes.
            _CountryId = 0
            ' The three captions start at their Default_ constants, so a fresh survey already
            ' passes those caption checks in Validation; Caption, MessageText, Version and Url
            ' start as Nothing and fail until they are set.
            _AcceptCaption = Default_AcceptCaption
            _DeclineCaption = Default_DeclineCaption
            _LaterCaption = Default_LaterCaption
        End Sub

        ''' <summary>
        ''' Creates a new instance of the Survey class.
        ''' </summary>
        Public Shared Function Create(provider As Provider) As Survey
            ' A null provider is rejected here, before the constructor runs.
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return New Survey(provider)
        End Function

#Region " Class Property Declarations "

        Private _SurveyId As Integer

        Public Property SurveyId() As Integer
            Get
                Return _SurveyId
            End Get
            Set(value As Integer)
                _SurveyId = value
            End Set
        End Property

        ''' <summary>
        ''' The MaxLength constants are declared for callers and storage code; nothing in this class
        ''' truncates values or checks them against these limits.
        ''' </summary>
        Public Const VersionMaxLength As Integer = 20

        Private _Version As String

        Public Property Version() As String
            Get
                Return _Version
            End Get
            Set(value As String)
                _Version = value
            End Set
        End Property

        Public Const MessageTextMaxLength As Integer = 2048

        Private _MessageText As String

        Public Property MessageText() As String
            Get
                Return _MessageText
            End Get
            Set(value As String)
                _MessageText = value
            End Set
        End Property

        Private _Enabled As Boolean

        Public Property Enabled() As Boolean
            Get
                Return _Enabled
            End Get
            Set(value As Boolean)
                _Enabled = value
            End Set
        End Property

        Private _CountryId As Integer

        Public Property CountryId() As Integer
            Get
                Return _CountryId
            End Get
            Set(value As Integer)
                _CountryId = value
            End Set
        End Property

        Public Const UrlMaxLength As Integer = 2048

        Private _Url As String

        Public Property Url() As String
            Get
                Return _Url
            End Get
            Set(value As String)
                _Url = value
            End Set
        End Property

        Public Const AcceptCaptionMaxLength As Integer = 255
        Public Const Default_AcceptCaption As String = "Giv feedback"
        Private _AcceptCaption As String

        Public Property AcceptCaption() As String
            Get
                Return _AcceptCaption
            End Get
            Set(value As String)
                _AcceptCaption = value
            End Set
        End Property
        Public Const DeclineCaptionMaxLength As Integer = 255

        Public Const Default_DeclineCaption As String = "Nej tak"
        Private _DeclineCaption As String

        Public Property DeclineCaption() As String
            Get
                Return _DeclineCaption
            End Get
            Set(value As String)
                _DeclineCaption = value
            End Set
        End Property
        Public Const LaterCaptionMaxLength As Integer = 255

        Public Const Default_LaterCaption As String = "Spørg mig senere"

        Private _LaterCaption As String

        Public Property LaterCaption() As String
            Get
                Return _LaterCaption
            End Get
            Set(value As String)
                _LaterCaption = value
            End Set
        End Property

        Public Const CaptionMaxLength As Integer = 255

        Private _Caption As String

        Public Property Caption() As String
            Get
                Return _Caption
            End Get
            Set(value As String)
                _Caption = value
            End Set
        End Property

#End Region

#Region " Reload "

        ''' <summary>
        ''' Empty override: calling Reload leaves every property unchanged.
        ''' </summary>
        Public Overrides Sub Reload()
        End Sub

#End Region

#Region " LoadAll "

        Public Shared Function LoadAll(provider As Provider) As GartaNiaObjectList(Of Survey)
            If provider Is Nothing Then Throw New ArgumentNullException("LoadAll")
            ' Returns the provider's list as it is; this method adds nothing beyond the null
            ' check.
            Return provider.Survey.LoadAll()
        End Function
#End Region

#Region " LoadBy... "

        Public Shared Function LoadById(provider As Provider, surveyId As Integer) As Survey
            If provider Is Nothing Then Throw New ArgumentNullException("LoadAll")
            Return provider.Survey.LoadById(surveyId)
        End Function

#End Region


#Region " Save "

        ''' <summary>
        ''' Inserts or updates the object in the database, via the provider class
        ''' </summary>
        Public Function Save() As Integer
            If Me.Provider Is Nothing Then Throw New ArgumentNullException("Save")
            ' The provider's Save returns the key of the stored row. That value is copied into
            ' SurveyId when it differs, so after an insert the object carries its new key.
            Dim newSurveyId As Integer = Me.Provider.Survey.Save(Me)
            If Me.SurveyId <> newSurveyId Then Me.SurveyId = newSurveyId
            Return Me.SurveyId
        End Function

        ''' <summary>
        ''' Runs every field check before returning instead of stopping at the first failure, so the
        ''' caller gets the full list. msgException is ByRef and is appended to, so any text the
        ''' caller passes in stays in front of the field names.
        ''' </summary>
        Public Shared Function Validation(surveyItem As Survey, ByRef msgException As String) As Boolean
            If surveyItem Is Nothing Then
                ' A null item overwrites msgException and returns at once, without the "There are
                ' empty field(s):" header.
                msgException = "Item is null"
                Return False
            End If

            Dim returnValue As Boolean = True
            If String.IsNullOrEmpty(surveyItem.Caption) Then
                ' Each failing check appends a CR LF and then the field name; the leading CR LF
                ' left by the first append is removed by Trim at the end.
                msgException &= vbCrLf & "Caption"
                returnValue = False
            End If

            If String.IsNullOrEmpty(surveyItem.MessageText) Then
                msgException &= vbCrLf & "MessageText"
                returnValue = False
            End If
            If String.IsNullOrEmpty(surveyItem.Version) Then
                msgException &= vbCrLf & "Version"
                returnValue = False
            End If
            If String.IsNullOrEmpty(surveyItem.Url) Then
                msgException &= vbCrLf & "Url"
                returnValue = False
            End If
            If String.IsNullOrEmpty(surveyItem.AcceptCaption) Then
                msgException &= vbCrLf & "AcceptCaption"
                returnValue = False
            End If
            If String.IsNullOrEmpty(surveyItem.DeclineCaption) Then
                msgException &= vbCrLf & "DeclineCaption"
                returnValue = False
            End If

            If String.IsNullOrEmpty(surveyItem.LaterCaption) Then
                msgException &= vbCrLf & "LaterCaption"
                returnValue = False
            End If

            ' CountryId is a number, so 0 or a negative value counts as missing here. The message
            ' uses the label Country, not CountryId. Enabled is not among the checks.
            If surveyItem.CountryId <= 0 Then
                msgException &= vbCrLf & "Country"
                returnValue = False
            End If

            ' Example: Caption and Url are empty and msgException starts as Nothing. The text
            ' becomes CR LF Caption CR LF Url. Trim drops the leading CR LF, and the result is the
            ' header, a CR LF, then Caption and Url on separate lines.
            If returnValue = False AndAlso Not String.IsNullOrEmpty(msgException) Then
                msgException = "There are empty field(s):" & vbCrLf & msgException.Trim()
            End If

            Return returnValue
        End Function

#End Region

#Region " Delete "

        Public Shared Sub Delete(provider As Provider, surveyId As Integer)
            If provider Is Nothing Then Throw New ArgumentNullException("Delete")
            provider.Survey.Delete(surveyId)
        End Sub
#End Region

#Region " other methods "
        Public Shared Function LoadByCustomer(provider As Provider, customerName As String, encryptedDatabaseNameHash As Byte()) As Survey
            If provider Is Nothing Then Throw New ArgumentNullException("LoadByCustomer")
            ' The customer name and the hash bytes are passed through untouched; how they are
            ' matched is up to the provider.
            Return provider.Survey.LoadByCustomer(customerName, encryptedDatabaseNameHash)
        End Function

        Public Shared Function IsShown(provider As Provider, surveyId As Integer) As Boolean
            If provider Is Nothing Then Throw New ArgumentNullException("LoadByCustomer")
            ' IsShown and MarkAsShown work on the same surveyId: one asks the provider about the
            ' shown state, the other tells the provider to record it.
            Return provider.Survey.IsShown(surveyId)
        End Function

        Public Shared Sub MarkAsShown(provider As Provider, surveyId As Integer)
            If provider Is Nothing Then Throw New ArgumentNullException("LoadByCustomer")
            provider.Survey.MarkAsShown(surveyId)
        End Sub

#End Region

#Region " Methods required by SerializableObject class "
        ''' <summary>
        ''' Reads the current object from an XML string
        ''' </summary>
        ''' <param name="xmlString">The XML string to read from.</param>
        Public Shared Function FromXmlString(provider As Provider, xmlString As String) As Survey
            ' Null or empty input returns Nothing instead of throwing; malformed XML still throws
            ' from LoadXml.
            If Not String.IsNullOrEmpty(xmlString) Then
                Dim xmlDoc As New XmlDocument()
                xmlDoc.LoadXml(xmlString)
                ' Two layouts are accepted: a root element named object that wraps the Survey
                ' element, or a Survey element that is the root itself.
                Dim currentElement As XmlElement = TryCast(xmlDoc.SelectSingleNode("object"), XmlElement)
                If Not currentElement Is Nothing AndAlso currentElement.HasChildNodes AndAlso currentElement.ChildNodes.Count > 0 Then
                    ' Only the first child node of the object wrapper is read; any further
                    ' children are ignored.
                    Return FromXml(provider, TryCast(currentElement.ChildNodes(0), XmlElement))
                End If
                ' When there is no object wrapper, or the wrapper has no children, the document's
                ' root element is passed on, and FromXml then requires it to be named Survey.
                Return FromXml(provider, TryCast(xmlDoc.SelectSingleNode("/*"), XmlElement))
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Writes the current object to an XML element.
        ''' </summary>
        ''' <param name="parentElement">The parent XML element.</param>
        Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement

            ' The base ToXml supplies the element, and the attributes below are added to it. Their
            ' names must stay identical to the ones FromXml reads.
            Dim currentElement As XmlElement = MyBase.ToXml(parentElement)

            SetAttribute(currentElement, "surveyId", _SurveyId)
            SetAttribute(currentElement, "version", _Version)
            SetAttribute(currentElement, "messageText", _MessageText)
            SetAttribute(currentElement, "enabled", _Enabled)
            SetAttribute(currentElement, "countryId", _CountryId)
            SetAttribute(currentElement, "url", _Url)
            SetAttribute(currentElement, "acceptCaption", _AcceptCaption)
            SetAttribute(currentElement, "declineCaption", _DeclineCaption)
            SetAttribute(currentElement, "laterCaption", _LaterCaption)
            SetAttribute(currentElement, "caption", _Caption)
            Return currentElement
        End Function

        ''' <summary>
        ''' Reads the current object from an XML element and returns an instance of the current class.
        ''' </summary>
        ''' <param name="currentElement">The XML element being read.</param>
        Public Shared Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As Survey
            ' The element name must equal the class name Survey exactly; any other name throws
            ' ArgumentException, and the message gives both the expected and the actual name.
            If currentElement.Name <> GetType(Survey).Name Then
                Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(Survey).Name, currentElement.Name))
            End If

            ' The constructor's defaults are set first and are then replaced by the values read
            ' below, including the three captions.
            Dim instance As New Survey(provider)

            instance.SurveyId = GetInteger(currentElement, "surveyId")
            instance.Version = GetString(currentElement, "version")
            instance.MessageText = GetString(currentElement, "messageText")
            instance.Enabled = GetBoolean(currentElement, "enabled")
            instance.CountryId = GetInteger(currentElement, "countryId")
            instance.Url = GetString(currentElement, "url")
            instance.AcceptCaption = GetString(currentElement, "acceptCaption")
            instance.DeclineCaption = GetString(currentElement, "declineCaption")
            instance.LaterCaption = GetString(currentElement, "laterCaption")
            instance.Caption = GetString(currentElement, "caption")
            Return instance
        End Function
#End Region

    End Class

End Namespace
