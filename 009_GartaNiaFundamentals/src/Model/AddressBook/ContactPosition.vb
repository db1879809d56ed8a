' Holds contact position values, each flagged for use as a position, as a relation, or both. Every
' load goes through provider.ContactPosition. LoadAllUsedAsPosition and LoadAllUsedAsRelation call
' LoadAll and filter in memory, so each call fetches the full list. An id of 0 marks an unsaved
' object, and Save replaces the id with whatever the provider returns. ToXml and FromXml
' round-trip the id, the text and both flags, and the flags are optional when reading.
Namespace Model.AddressBook
''' <summary>
''' Class handling BE operations on contact positions
''' </summary>
Public Class ContactPosition : Inherits Model.GartaNiaObject

    Friend Sub New(provider As Provider)
        MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Identifier for the not listed contact position
    ''' </summary>
    Public Const FREETEXT_CONTACTPOSITIONID As Integer = -8
    Private _ContactPositionId As Integer
    Public Property ContactPositionId() As Integer
        Get
            Return _ContactPositionId
        End Get
        Set(ByVal value As Integer)
            _ContactPositionId = value
        End Set
    End Property

    Public Overrides ReadOnly Property IsNewObject As Boolean
        Get
            ' The value stays True until Save stores a nonzero id returned by the provider.
            Return Me.ContactPositionId = 0
        End Get
    End Property

    ''' <summary>
    ''' The Position setter does not check this length and stores any string as given.
    ''' </summary>
    Public Const PositionMaxLength As Integer = 100
    Private _Position As String
    Public Property Position() As String
        Get
            Return _Position
        End Get
        Set(ByVal value As String)
            _Position = value
        End Set
    End Property

    Private _UseAsPosition As Boolean
    Public Property UseAsPosition() As Boolean
        Get
            Return _UseAsPosition
        End Get
        Set(ByVal value As Boolean)
            _UseAsPosition = value
        End Set
    End Property

    Private _UseAsRelation As Boolean
    Public Property UseAsRelation() As Boolean
        Get
            Return _UseAsRelation
        End Get
        Set(ByVal value As Boolean)
            _UseAsRelation = value
        End Set
    End Property

    Public Shared Function Create(provider As Provider) As ContactPosition
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        Return New ContactPosition(provider)
    End Function

    Public Overrides Sub Reload()
    End Sub

    Public Shared Function LoadAll(provider As Provider) As GartaNiaObjectList(Of ContactPosition)
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        Return provider.ContactPosition.LoadAll()
    End Function

    Public Shared Function LoadAllUsedAsPosition(provider As Provider) As GartaNiaObjectList(Of ContactPosition)
        If provider Is Nothing Then Throw New ArgumentNullException("provider")

        ' The result starts empty, so a Nothing or empty LoadAll result yields an empty list,
        ' never Nothing.
        Dim result As New GartaNiaObjectList(Of ContactPosition)
        Dim allPositions As GartaNiaObjectList(Of ContactPosition) = LoadAll(provider)

        If allPositions IsNot Nothing AndAlso allPositions.Count > 0 Then
            For Each contactPosition As ContactPosition In allPositions
                ' A position with both flags set is returned by this method and by
                ' LoadAllUsedAsRelation.
                If contactPosition.UseAsPosition Then
                    result.Add(contactPosition)
                End If
            Next
        End If

        Return result
    End Function

    Public Shared Function LoadAllUsedAsRelation(provider As Provider) As GartaNiaObjectList(Of ContactPosition)
        If provider Is Nothing Then Throw New ArgumentNullException("provider")

        Dim result As New GartaNiaObjectList(Of ContactPosition)
        Dim allPositions As GartaNiaObjectList(Of ContactPosition) = LoadAll(provider)

        If allPositions IsNot Nothing AndAlso allPositions.Count > 0 Then
            For Each contactPosition As ContactPosition In allPositions
                If contactPosition.UseAsRelation Then
                    result.Add(contactPosition)
                End If
            Next
        End If

        Return result
    End Function

    Public Shared Function LoadById(provider As Provider, contactPositionId As Integer) As ContactPosition
        ' The order of checks matters: 0 returns Nothing even when the provider is Nothing, while
        ' any negative id throws only after the provider check.
        If contactPositionId = 0 Then Return Nothing
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        If contactPositionId <= 0 Then Throw New ArgumentOutOfRangeException("contactPositionId", contactPositionId, "The parameter has a value above 0")

        Return provider.ContactPosition.LoadById(contactPositionId)
    End Function

    Public Function Save() As Integer
        ' The id is assigned through the property, so IsNewObject turns False once the provider
        ' returns a nonzero id.
        ContactPositionId = Me.Provider.ContactPosition.Save(Me)
        Return ContactPositionId
    End Function

    Public Shared Function CheckName(provider As Provider, contactPositionId As Integer, position As String) As Boolean
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        ' An empty string also throws ArgumentNullException here, and the provider is never called
        ' for it.
        If String.IsNullOrEmpty(position) Then Throw New ArgumentNullException("position", "The parameter haven't an empty value")

        Return provider.ContactPosition.CheckName(contactPositionId, position)
    End Function

    Public Shared Sub Delete(provider As Provider, contactPositionId As Integer)
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        ' No id check is made here, so 0 or a negative id goes straight to the provider.
        provider.ContactPosition.Delete(contactPositionId)
    End Sub

    Public Shared Function InUse(provider As Provider, contactPositionId As Integer) As Boolean
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        ' Whether the position is referenced elsewhere is decided entirely by
        ' provider.ContactPosition.InUse.
        Return provider.ContactPosition.InUse(contactPositionId)
    End Function

    Public Shadows Function Clone() As ContactPosition
        Return DirectCast(MyBase.Clone, ContactPosition)
    End Function

    Public Shared Function CreateDummyPosition(provider As Provider) As ContactPosition
        ' The dummy keeps id 0, so IsNewObject is True and both flags are False; only the Position
        ' text is set from the label, using the given provider.
        Return New ContactPosition(provider) With {.Position = Label.GetLabel("@General_EmptyBrackets", provider)}
    End Function

    Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
        Dim element = MyBase.ToXml(parentElement)
        SetAttribute(element, "contactPositionId", Me.ContactPositionId)
        SetAttribute(element, "position", Me.Position)
        SetAttribute(element, "useAsPosition", Me.UseAsPosition)
        SetAttribute(element, "useAsRelation", Me.UseAsRelation)
        Return element
    End Function

    Public Shared Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As ContactPosition
        If currentElement.Name <> GetType(ContactPosition).Name Then Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(ContactPosition).Name, currentElement.Name))
        Dim element As New ContactPosition(provider)
        With element
            .ContactPositionId = GetInteger(currentElement, "contactPositionId")
            .Position = GetString(currentElement, "position")
            ' When an attribute is missing the flag keeps its default of False, so XML without
            ' these attributes still loads.
            If currentElement.Attributes("useAsPosition") IsNot Nothing Then .UseAsPosition = GetBoolean(currentElement, "useAsPosition")
            If currentElement.Attributes("useAsRelation") IsNot Nothing Then .UseAsRelation = GetBoolean(currentElement, "useAsRelation")
        End With
        Return element
    End Function

    Public Overrides Function ToString() As String
        ' An object whose Position was never set returns Nothing here.
        Return Me.Position
    End Function

End Class
End Namespace
