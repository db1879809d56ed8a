' Describes one actor preset for a document flow type. `ActorType` says whether `ActorId` refers
' to a user, a group or a form field, and `Position` orders the actors. `ActorDisplayName` is
' resolved lazily by loading that user, group or field through the provider, unless a name was
' assigned directly, as the `Convert*` factory methods do. Loading, saving and deleting check
' their arguments and delegate to `provider.DocumentFlowPredefinedActor`. XML keeps only ids, type
' and position, so the display name is resolved again and `AccessRelation` falls back to
' `Internal` after a round trip.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.MetaForms

Namespace Model
Public Class DocumentFlowPredefinedActor
    Inherits GartaNiaObject

#Region "Properties/Fields"
    Private _PredefinedActorId As Integer
    Public Property PredefinedActorId() As Integer
        Get
            Return _PredefinedActorId
        End Get
        Set(ByVal value As Integer)
            _PredefinedActorId = value
        End Set
    End Property

    Private _DocumentFlowTypeId As Integer
    Public Property DocumentFlowTypeId() As Integer
        Get
            Return _DocumentFlowTypeId
        End Get
        Set(ByVal value As Integer)
            _DocumentFlowTypeId = value
        End Set
    End Property

    ''' <summary>
    ''' How this id is read depends on `ActorType`: a user id for `User`, a group id for `Group`,
    ''' and a field id for `DocumentAuthor` and `MetaFormField`.
    ''' </summary>
    Private _ActorId As Integer
    Public Property ActorId() As Integer
        Get
            Return _ActorId
        End Get
        Set(ByVal value As Integer)
            _ActorId = value
        End Set
    End Property

    Private _ActorType As DocumentFlowPredefinedActorType = DocumentFlowPredefinedActorType.Undefined
    Public Property ActorType() As DocumentFlowPredefinedActorType
        Get
            Return _ActorType
        End Get
        Set(ByVal value As DocumentFlowPredefinedActorType)
            _ActorType = value
        End Set
    End Property

    ''' <summary>
    ''' Used to store the order in which the actors appear in each document flow.
    ''' </summary>
    Private _Position As Integer
    Public Property Position() As Integer
        Get
            Return _Position
        End Get
        Set(ByVal value As Integer)
            _Position = value
        End Set
    End Property

    ''' <summary>
    ''' Produces a readable label for `ActorType` via `EnumValueToLabel`. It is computed on every
    ''' read and never stored.
    ''' </summary>
    Public ReadOnly Property ActorTypeName() As String
        Get
            Return EnumValueToLabel.EnumValueToString(ActorType)
        End Get
    End Property

    ''' <summary>
    ''' Starts as an empty string so that the first read of the getter triggers the lookup below.
    ''' </summary>
    Private _ActorDisplayName As String = ""
    Public Property ActorDisplayName() As String
        Get
            ' The name is resolved only while the cached value is empty. A successful lookup is
            ' cached, but a missing user, group or field, or an `Undefined` type, leaves it empty,
            ' so each later read queries the provider again. Assigning a non-empty name skips
            ' lookups entirely; assigning "" turns them back on.
            If String.IsNullOrEmpty(_ActorDisplayName) Then
                Select Case ActorType
                    Case DocumentFlowPredefinedActorType.User
                        Dim user As Model.Users.User = Model.Users.User.LoadById(Provider, ActorId, False, False)

                        If user IsNot Nothing Then
                            _ActorDisplayName = user.UserName
                        End If

                    Case DocumentFlowPredefinedActorType.Group
                        Dim group As Model.Users.Group = Model.Users.Group.LoadById(Provider, ActorId)

                        If group IsNot Nothing Then
                            _ActorDisplayName = group.Name
                        End If

                    ' Both of these types store a form field id in `ActorId`, so both take the
                    ' field's display name.
                    Case DocumentFlowPredefinedActorType.DocumentAuthor, DocumentFlowPredefinedActorType.MetaFormField
                        Dim actorField As Field = Field.LoadByFieldId(Provider, ActorId)

                        If actorField IsNot Nothing Then
                            _ActorDisplayName = actorField.DisplayName
                        End If
                End Select
            End If

            Return _ActorDisplayName
        End Get
        Set(value As String)
            _ActorDisplayName = value
        End Set
    End Property

    ''' <summary>
    ''' `Internal` is used unless a converter copies a relation from a loaded user. This value is
    ''' not serialized.
    ''' </summary>
    Private _AccessRelation As UserAccessRelation = UserAccessRelation.Internal
    Public Property AccessRelation() As UserAccessRelation
        Get
            Return _AccessRelation
        End Get
        Set(ByVal value As UserAccessRelation)
            _AccessRelation = value
        End Set
    End Property
#End Region


#Region "Constructors"
    Public Shared Function Create(ByVal provider As Provider) As DocumentFlowPredefinedActor
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If

        Return New DocumentFlowPredefinedActor(provider)
    End Function

    ''' <summary>
    ''' Keeps the order of `userList`, one actor per user. A `Nothing` list makes `For Each` throw
    ''' `NullReferenceException`.
    ''' </summary>
    Public Shared Function ConvertUserListToActorList(provider As Provider, userList As GartaNiaObjectList(Of Model.Users.User)) As GartaNiaObjectList(Of DocumentFlowPredefinedActor)
        Dim actorList As New GartaNiaObjectList(Of DocumentFlowPredefinedActor)

        For Each user As Model.Users.User In userList
            actorList.Add(ConvertUserToActor(provider, user))
        Next

        Return actorList
    End Function

    ''' <summary>
    ''' The display name is set here, so reading it later makes no provider call.
    ''' `DocumentFlowTypeId`, `Position` and `PredefinedActorId` stay 0 until the caller sets them.
    ''' </summary>
    Public Shared Function ConvertUserToActor(provider As Provider, user As Model.Users.User) As DocumentFlowPredefinedActor
        Dim actor As DocumentFlowPredefinedActor = Create(provider)
        actor.ActorType = DocumentFlowPredefinedActorType.User
        actor.ActorId = user.UserId
        actor.ActorDisplayName = user.UserName
        actor.AccessRelation = user.AccessRelation

        Return actor
    End Function

    ''' <summary>
    ''' Keeps the order of `partList`, one actor per part, built by `ConvertPartToActor`.
    ''' </summary>
    Public Shared Function ConvertPartListToActorList(provider As Provider, partList As GartaNiaObjectList(Of Model.Part.Part)) As GartaNiaObjectList(Of DocumentFlowPredefinedActor)
        Dim actorList As New GartaNiaObjectList(Of DocumentFlowPredefinedActor)

        For Each part As Model.Part.Part In partList
            actorList.Add(ConvertPartToActor(provider, part))
        Next

        Return actorList
    End Function

    ''' <summary>
    ''' The part becomes a `User` actor whose `ActorId` is `PartRecordId`. That same id is used to
    ''' load a user for the access relation. If no user is found, the actor keeps the `Internal`
    ''' default.
    ''' </summary>
    Public Shared Function ConvertPartToActor(provider As Provider, part As Model.Part.Part) As DocumentFlowPredefinedActor
        Dim actor As DocumentFlowPredefinedActor = Create(provider)
        actor.ActorType = DocumentFlowPredefinedActorType.User
        actor.ActorId = part.PartRecordId
        actor.ActorDisplayName = part.DisplayName

        Dim user As Users.User = Users.User.LoadById(provider, part.PartRecordId, False, False)

        If user IsNot Nothing Then
            actor.AccessRelation = user.AccessRelation
        End If

        Return actor
    End Function

    ''' <summary>
    ''' `DirectCast` succeeds only if the base `Clone` returns an object of this runtime type.
    ''' </summary>
    Public Function Clone() As DocumentFlowPredefinedActor
        Return DirectCast(MyBase.Clone(), DocumentFlowPredefinedActor)
    End Function

    ''' <summary>
    ''' A type id of 0 or below returns an empty list without calling the provider, so unsaved flow
    ''' types yield no actors instead of an error.
    ''' </summary>
    Public Shared Function LoadByDocumentFlowTypeId(ByVal provider As Provider, ByVal documentFlowTypeId As Integer) As GartaNiaObjectList(Of DocumentFlowPredefinedActor)
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If

        If documentFlowTypeId <= 0 Then
            Return New GartaNiaObjectList(Of DocumentFlowPredefinedActor)
        End If

        Return provider.DocumentFlowPredefinedActor.LoadByDocumentFlowTypeId(documentFlowTypeId)
    End Function
#End Region

#Region "Methods"
    ''' <summary>
    ''' Uses this object's `PredefinedActorId`. On an actor that was never saved the id is 0, and
    ''' the static overload throws `ArgumentOutOfRangeException`.
    ''' </summary>
    Public Sub Delete()
        Delete(Provider, PredefinedActorId)
    End Sub

    Public Shared Sub Delete(ByVal provider As Provider, ByVal predefinedActorId As Integer)
        ' The id is checked before the provider. A bad id together with a `Nothing` provider
        ' therefore reports the id.
        If predefinedActorId <= 0 Then
            Throw New ArgumentOutOfRangeException("predefinedActorId", "predefinedActorId must be greater than 0.")
        End If

        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If

        provider.DocumentFlowPredefinedActor.Delete(predefinedActorId)
    End Sub

    ''' <summary>
    ''' Returns the saved id without assigning it to `documentFlowPredefinedActor`. The instance
    ''' `Save` does store it.
    ''' </summary>
    Public Shared Function Save(ByVal provider As Provider, ByVal documentFlowPredefinedActor As DocumentFlowPredefinedActor) As Integer
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If

        Return provider.DocumentFlowPredefinedActor.Save(documentFlowPredefinedActor)
    End Function

    ''' <summary>
    ''' Stores the returned id so that a later `Delete()` on this instance targets the saved record.
    ''' </summary>
    Public Sub Save()
        PredefinedActorId = Provider.DocumentFlowPredefinedActor.Save(Me)
    End Sub
#End Region

#Region "Construction/Destruction"
    Friend Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub
#End Region

#Region "Serialization"
    ''' <summary>
    ''' Writes only the ids, type (as an integer) and position. `ActorDisplayName` and
    ''' `AccessRelation` are not included.
    ''' </summary>
    Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
        Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)

        SetAttribute(currentElement, "predefinedActorId", PredefinedActorId)
        SetAttribute(currentElement, "documentFlowTypeId", DocumentFlowTypeId)
        SetAttribute(currentElement, "actorId", ActorId)
        SetAttribute(currentElement, "actorType", CInt(ActorType))
        SetAttribute(currentElement, "position", Position)

        Return currentElement
    End Function

    ''' <param name="provider">
    ''' Accessor to GartaNia object data (GartaNia database, in our case).
    ''' </param>
    Public Shared Shadows Function FromXml(provider As Provider, ByVal currentElement As System.Xml.XmlElement) As DocumentFlowPredefinedActor
        ' Raises `ArgumentException` when the tag does not match the class name. The object is
        ' rebuilt from the five written attributes only.
        If currentElement.Name <> GetType(DocumentFlowPredefinedActor).Name Then
            Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", (GetType(DocumentFlowPredefinedActor).Name), currentElement.Name))
        End If

        Dim result As New DocumentFlowPredefinedActor(provider)

        result.PredefinedActorId = SerializableObject.GetInteger(currentElement, "predefinedActorId")
        result.DocumentFlowTypeId = SerializableObject.GetInteger(currentElement, "documentFlowTypeId")
        result.ActorId = SerializableObject.GetInteger(currentElement, "actorId")
        result.ActorType = CType(SerializableObject.GetInteger(currentElement, "actorType"), DocumentFlowPredefinedActorType)
        result.Position = SerializableObject.GetInteger(currentElement, "position")

        Return result
    End Function
#End Region

End Class
End Namespace
