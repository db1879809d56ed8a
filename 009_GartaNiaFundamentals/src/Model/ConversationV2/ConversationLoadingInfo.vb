' Carries paging bookkeeping for loading conversation entries in batches: totals, how many have
' been loaded, how many remain, and the lowest id and date in the current batch. It can travel as
' an element inside a larger document (ToXml/FromXml) or as a standalone string. PackXml builds
' that string and stores it in Xml, and UnPackXml rebuilds an instance from such a string. All of
' these write a value only when it differs from its initial default, so a missing attribute reads
' back as that default.
Namespace Model.ConversationV2
Public Class ConversationLoadingInfo
    Inherits GartaNiaObject


#Region "Constructor And Create Method"

    Public Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

    Public Sub New()
        MyBase.New()
    End Sub

    Public Shared Function Create(provider As Provider) As ConversationLoadingInfo
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        Return New ConversationLoadingInfo(provider)
    End Function

#End Region 'Constructor And Create Method


#Region "Properties"

    ''' <summary>
    ''' These three counts are written only when positive, so 0 and negative values both read back
    ''' as 0.
    ''' </summary>
    Private _TotalCountInDB As Integer = 0
    Public Property TotalCountInDB As Integer
        Get
            Return _TotalCountInDB
        End Get
        Set(value As Integer)
            _TotalCountInDB = value
        End Set
    End Property

    Private _CountLoadedFromDB As Integer = 0
    Public Property CountLoadedFromDB As Integer
        Get
            Return _CountLoadedFromDB
        End Get
        Set(value As Integer)
            _CountLoadedFromDB = value
        End Set
    End Property

    Private _CountNotLoadedYet As Integer = 0
    Public Property CountNotLoadedYet As Integer
        Get
            Return _CountNotLoadedYet
        End Get
        Set(value As Integer)
            _CountNotLoadedYet = value
        End Set
    End Property

    ''' <summary>
    ''' Integer.MaxValue is the "nothing loaded yet" start, so any real id compares lower when
    ''' taking a minimum; the serializers omit it.
    ''' </summary>
    Private _MinimalConversationIdInBunch As Integer = Integer.MaxValue
    Public Property MinimalConversationIdInBunch As Integer
        Get
            Return _MinimalConversationIdInBunch
        End Get
        Set(value As Integer)
            _MinimalConversationIdInBunch = value
        End Set
    End Property

    ''' <summary>
    ''' MAX_DATE plays the same "unset" role for dates and is likewise never written.
    ''' </summary>
    Private _MinimalDateInBunch As Date = GartaNia.Fundamentals.General.MAX_DATE
    Public Property MinimalDateInBunch As Date
        Get
            Return _MinimalDateInBunch
        End Get
        Set(value As Date)
            _MinimalDateInBunch = value
        End Set
    End Property

    Private _FeedBackMessage As String = String.Empty
    Public Property FeedBackMessage As String
        Get
            Return _FeedBackMessage
        End Get
        Set(value As String)
            _FeedBackMessage = value
        End Set
    End Property

    ''' <summary>
    ''' Holds the string produced by PackXml; it is not itself serialized by ToXml or PackXml.
    ''' </summary>
    Private _Xml As String
    Public Property Xml() As String
        Get
            Return _Xml
        End Get
        Set(ByVal Value As String)
            _Xml = Value
        End Set
    End Property

#End Region 'Properties


#Region "Xml"

    ''' <summary>
    ''' Same attribute names and omission rules as PackXml, but nested under the parent element the
    ''' base class supplies.
    ''' </summary>
    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
        Dim myRoot As System.Xml.XmlElement = MyBase.ToXml(parentElement)

        If TotalCountInDB > 0 Then
            SetAttribute(myRoot, "tCDB", TotalCountInDB)
        End If
        If CountLoadedFromDB > 0 Then
            SetAttribute(myRoot, "cLFDB", CountLoadedFromDB)
        End If
        If CountNotLoadedYet > 0 Then
            SetAttribute(myRoot, "cNLY", CountNotLoadedYet)
        End If
        If MinimalConversationIdInBunch < Integer.MaxValue Then
            SetAttribute(myRoot, "mCIIB", MinimalConversationIdInBunch)
        End If
        If MinimalDateInBunch < GartaNia.Fundamentals.General.MAX_DATE Then
            SetAttribute(myRoot, "mDIB", MinimalDateInBunch)
        End If
        If Not String.IsNullOrEmpty(FeedBackMessage) Then
            SetAttribute(myRoot, "fBM", FeedBackMessage)
        End If

        Return myRoot
    End Function

    Public Shared Shadows Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As ConversationLoadingInfo

        ' The element name must be the class name; UnPackXml performs no such check.
        If currentElement.Name <> GetType(ConversationLoadingInfo).Name Then Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(ConversationLoadingInfo).Name, currentElement.Name))
        Dim runningConversationLoadingInfo As ConversationLoadingInfo = New ConversationLoadingInfo(provider)
        With runningConversationLoadingInfo
            If currentElement.HasAttribute("tCDB") Then
                .TotalCountInDB = SerializableObject.GetInteger(currentElement, "tCDB")
            End If
            If currentElement.HasAttribute("cLFDB") Then
                .CountLoadedFromDB = SerializableObject.GetInteger(currentElement, "cLFDB")
            End If
            If currentElement.HasAttribute("cNLY") Then
                .CountNotLoadedYet = SerializableObject.GetInteger(currentElement, "cNLY")
            End If
            If currentElement.HasAttribute("mCIIB") Then
                .MinimalConversationIdInBunch = SerializableObject.GetInteger(currentElement, "mCIIB")
            End If
            If currentElement.HasAttribute("mDIB") Then
                .MinimalDateInBunch = SerializableObject.GetDate(currentElement, "mDIB")
            End If
            If currentElement.HasAttribute("fBM") Then
                .FeedBackMessage = SerializableObject.GetString(currentElement, "fBM")
            End If
        End With
        Return runningConversationLoadingInfo
    End Function


    ''' <summary>
    ''' Returns Nothing for a missing provider or empty text, and also when no element can be
    ''' located. Reads the same attributes as FromXml but from a parsed string. For example, PackXml
    ''' with 40 in total, 10 loaded and 30 pending gives an "object" wrapper around one element with
    ''' tCDB, cLFDB and cNLY, which this reads back into those three counts.
    ''' </summary>
    Public Shared Function UnPackXml(ByVal provider As Provider, ByVal xml As String) As ConversationLoadingInfo

        If provider Is Nothing OrElse String.IsNullOrEmpty(xml) Then
            Return Nothing
        End If
        Dim retVal As ConversationLoadingInfo = Nothing
        Try
            Dim myDocument As New System.Xml.XmlDocument
            ' Without a resolver, the parser does not fetch external DTDs or entities named in the
            ' text.
            myDocument.XmlResolver = Nothing
            myDocument.LoadXml(xml)

            ' Prefers the first child of an "object" root, as PackXml writes it. If that child is
            ' not an element, such as a comment, TryCast yields Nothing and the function returns
            ' Nothing. Without a wrapper, or with an empty one, it falls back to the document's
            ' root element, whatever its name.
            Dim xObject As System.Xml.XmlElement = TryCast(myDocument.SelectSingleNode("object"), System.Xml.XmlElement)
            Dim currentElement As System.Xml.XmlElement = Nothing
            If xObject IsNot Nothing AndAlso xObject.HasChildNodes AndAlso xObject.ChildNodes.Count > 0 Then
                currentElement = TryCast(xObject.ChildNodes(0), System.Xml.XmlElement)
            Else
                currentElement = TryCast(myDocument.SelectSingleNode("/*"), System.Xml.XmlElement)
            End If

            If currentElement IsNot Nothing Then
                retVal = New ConversationLoadingInfo(provider)
                With retVal
                    If currentElement.HasAttribute("tCDB") Then
                        .TotalCountInDB = SerializableObject.GetInteger(currentElement, "tCDB")
                    End If
                    If currentElement.HasAttribute("cLFDB") Then
                        .CountLoadedFromDB = SerializableObject.GetInteger(currentElement, "cLFDB")
                    End If
                    If currentElement.HasAttribute("cNLY") Then
                        .CountNotLoadedYet = SerializableObject.GetInteger(currentElement, "cNLY")
                    End If
                    If currentElement.HasAttribute("mCIIB") Then
                        .MinimalConversationIdInBunch = SerializableObject.GetInteger(currentElement, "mCIIB")
                    End If
                    If currentElement.HasAttribute("mDIB") Then
                        .MinimalDateInBunch = SerializableObject.GetDate(currentElement, "mDIB")
                    End If
                    If currentElement.HasAttribute("fBM") Then
                        .FeedBackMessage = SerializableObject.GetString(currentElement, "fBM")
                    End If
                End With
                Return retVal
            End If
        Catch ex As Exception
            ' Parse or conversion errors go to the logging helper; if control comes back from it,
            ' the function ends without a value and yields Nothing.
            Model.Log.LogException.ThrowDebugExceptionFromClient(provider, ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Builds an "object" root holding one element named after the runtime type, so a subclass
    ''' would produce its own tag. It applies the same omission rules as ToXml and keeps the result
    ''' in Xml, which UnPackXml can read back.
    ''' </summary>
    Public Sub PackXml()
        Dim xmlDocument As System.Xml.XmlDocument = New System.Xml.XmlDocument
        Dim xObject As System.Xml.XmlElement = xmlDocument.CreateElement("object")
        Dim rootElement As System.Xml.XmlElement = xObject.OwnerDocument.CreateElement(Me.GetType.Name)
        xObject.AppendChild(rootElement)
        xmlDocument.AppendChild(xObject)

        If TotalCountInDB > 0 Then
            SetAttribute(rootElement, "tCDB", TotalCountInDB)
        End If
        If CountLoadedFromDB > 0 Then
            SetAttribute(rootElement, "cLFDB", CountLoadedFromDB)
        End If
        If CountNotLoadedYet > 0 Then
            SetAttribute(rootElement, "cNLY", CountNotLoadedYet)
        End If
        If MinimalConversationIdInBunch < Integer.MaxValue Then
            SetAttribute(rootElement, "mCIIB", MinimalConversationIdInBunch)
        End If
        If MinimalDateInBunch < GartaNia.Fundamentals.General.MAX_DATE Then
            SetAttribute(rootElement, "mDIB", MinimalDateInBunch)
        End If
        If Not String.IsNullOrEmpty(FeedBackMessage) Then
            SetAttribute(rootElement, "fBM", FeedBackMessage)
        End If

        Me.Xml = xmlDocument.OuterXml
    End Sub

#End Region 'Xml


End Class
End Namespace
