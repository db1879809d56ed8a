' Carries one page of contact search results: a list of contacts plus four counts describing the
' list and the current letter. Objects are made through Create, FromXml or FromUserFriendlyXml.
' None of these members go through the provider's storage, and Reload is empty. ToXml and the
' version 1.0 user-friendly writer produce the same element. FromUserFriendlyXml dispatches on the
' version string, and only "1.0" has a reader.
Namespace Model.AddressBook
Public Class ContactSearchResult
    Inherits Model.GartaNiaObject

    ''' <summary>
    ''' Nothing on a newly created object; both XML writers skip the contacts child in that case.
    ''' </summary>
    Private _Contacts As GartaNiaObjectList(Of Contact)
    Public Property Contacts() As GartaNiaObjectList(Of Contact)
        Get
            Return _Contacts
        End Get
        Set(ByVal value As GartaNiaObjectList(Of Contact))
            _Contacts = value
        End Set
    End Property

    ''' <summary>
    ''' The four counts are plain values set by the caller, and no relation between them is
    ''' enforced.
    ''' </summary>
    Private _TotalContactsInList As Integer
    Public Property TotalContactsInList() As Integer
        Get
            Return _TotalContactsInList
        End Get
        Set(ByVal value As Integer)
            _TotalContactsInList = value
        End Set
    End Property

    Private _TotalContactsInLetter As Integer
    Public Property TotalContactsInLetter() As Integer
        Get
            Return _TotalContactsInLetter
        End Get
        Set(ByVal value As Integer)
            _TotalContactsInLetter = value
        End Set
    End Property

    Private _VisibleContactsInList As Integer
    Public Property VisibleContactsInList() As Integer
        Get
            Return _VisibleContactsInList
        End Get
        Set(ByVal value As Integer)
            _VisibleContactsInList = value
        End Set
    End Property

    Private _VisibleContactsInLetter As Integer
    Public Property VisibleContactsInLetter() As Integer
        Get
            Return _VisibleContactsInLetter
        End Get
        Set(ByVal value As Integer)
            _VisibleContactsInLetter = value
        End Set
    End Property

    Friend Sub New(provider As Provider)
        MyBase.New(provider)
    End Sub


    Public Shared Function Create(provider As Provider) As ContactSearchResult
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        Return New ContactSearchResult(provider)
    End Function


    Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
        Dim element = MyBase.ToXml(parentElement)
        SetAttribute(element, "totalContactsInList", Me.TotalContactsInList)
        SetAttribute(element, "totalContactsInLetter", Me.TotalContactsInLetter)
        SetAttribute(element, "visibleContactsInList", Me.VisibleContactsInList)
        SetAttribute(element, "visibleContactsInLetter", Me.VisibleContactsInLetter)

        ' When Contacts is Nothing no "contacts" child is written, so reading back depends on how
        ' GartaNiaObjectList.FromXml treats a missing child.
        If Me.Contacts IsNot Nothing Then Me.Contacts.ToXml(element, "contacts")

        Return element
    End Function

    Public Shared Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As ContactSearchResult
        ' Unlike the other model classes, no tag-name check is made here, so any element is read
        ' as a search result.
        Dim contactSearchResult As New ContactSearchResult(provider)

        ' The counts are read from the same attribute names that ToXml and
        ' ToUserFriendlyXmlVersion1_0 write.
        contactSearchResult.TotalContactsInList = GetInteger(currentElement, "totalContactsInList")
        contactSearchResult.TotalContactsInLetter = GetInteger(currentElement, "totalContactsInLetter")
        contactSearchResult.VisibleContactsInList = GetInteger(currentElement, "visibleContactsInList")
        contactSearchResult.VisibleContactsInLetter = GetInteger(currentElement, "visibleContactsInLetter")

        If contactSearchResult._Contacts Is Nothing Then contactSearchResult._Contacts = New GartaNiaObjectList(Of Contact)
        ' Contacts ends up as whatever GartaNiaObjectList.FromXml returns for the "contacts" child.
        contactSearchResult._Contacts = GartaNiaObjectList(Of Contact).FromXml(provider.Contact, currentElement, "contacts")

        Return contactSearchResult
    End Function

    Protected Overrides Function ToUserFriendlyXmlVersion1_0(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
        ' MyBase.ToXml is called here, not a base user-friendly writer, so the element and its
        ' attributes match ToXml exactly.
        Dim element = MyBase.ToXml(parentElement)
        SetAttribute(element, "totalContactsInList", Me.TotalContactsInList)
        SetAttribute(element, "totalContactsInLetter", Me.TotalContactsInLetter)
        SetAttribute(element, "visibleContactsInList", Me.VisibleContactsInList)
        SetAttribute(element, "visibleContactsInLetter", Me.VisibleContactsInLetter)

        If Me.Contacts IsNot Nothing Then Me.Contacts.ToXml(element, "contacts")

        Return element
    End Function

    Public Shared Function FromUserFriendlyXml(provider As Provider, currentElement As System.Xml.XmlElement, version As String) As ContactSearchResult
        ' The version is compared as an exact string, so only "1.0" is accepted; "1.00" or "1"
        ' throws NotImplementedException.
        Select Case version
            Case "1.0"
                Return FromUserFriendlyXmlVersion1_0(provider, currentElement)
            Case Else
                Throw New NotImplementedException("Parsing is not implemented for type """ + GetType(Contact).Name + """ in  version " + version)
        End Select
    End Function

    Protected Shared Function FromUserFriendlyXmlVersion1_0(provider As Provider, currentElement As System.Xml.XmlElement) As ContactSearchResult
        Dim contactSearchResult As New ContactSearchResult(provider)

        contactSearchResult.TotalContactsInList = GetInteger(currentElement, "totalContactsInList")
        contactSearchResult.TotalContactsInLetter = GetInteger(currentElement, "totalContactsInLetter")
        contactSearchResult.VisibleContactsInList = GetInteger(currentElement, "visibleContactsInList")
        contactSearchResult.VisibleContactsInLetter = GetInteger(currentElement, "visibleContactsInLetter")

        If contactSearchResult._Contacts Is Nothing Then contactSearchResult._Contacts = New GartaNiaObjectList(Of Contact)
        ' As in FromXml, the list built on the line above is replaced by the result of
        ' GartaNiaObjectList.FromXml.
        contactSearchResult._Contacts = GartaNiaObjectList(Of Contact).FromXml(provider.Contact, currentElement, "contacts")

        Return contactSearchResult
    End Function

    ''' <summary>
    ''' Reload does nothing, so a loaded result keeps its counts and contacts until they are set
    ''' again.
    ''' </summary>
    Public Overrides Sub Reload()

    End Sub
End Class
End Namespace
