' Holds the settings of one committee and converts them to and from XML. The settings cover where
' it sits in the node tree, its internal and external templates, formats and labels, its
' publishing and alert flags, and three minutes locations. ToXml writes every property as an
' attribute. FromXml reverses this starting from a fresh instance, so any attribute it skips keeps
' that instance's default. The shared Save, Load, Delete and publishing methods only check the
' provider and pass the call to provider.AgendaCommittee. The job methods decide from the job
' value, and for IsJobAvailable also from two flags, whether an action is offered and which
' permission it needs.
Imports GartaNia.Fundamentals.Enums
Imports System.Xml

Namespace Model.Agenda
Public Class Committee

	Inherits GartaNiaObject

#Region "Fields"

	''' <summary>
	''' Length limit of 30 for the label strings; the label setters in this class store a value of
	''' any length without checking it.
	''' </summary>
	Public Const LABEL_FIELD_LENGTH As Integer = 30

	''' <summary>
	''' Length limit of 30 for the week day, date and hours format strings; their setters here do
	''' not check it either.
	''' </summary>
	Public Const FORMAT_FIELD_LENGTH As Integer = 30

	''' <summary>
	''' Identifier of this committee; ToNodeBase copies it into the node's Id, and the shared
	''' Delete, UpdateName and LoadById take a value of the same kind.
	''' </summary>
	Private _Id As Integer

	''' <summary>
	''' Node type of the container the committee sits under; kept as an enum in memory but written
	''' to and read from XML as its integer value.
	''' </summary>
	Private _ParentType As NodeType

	''' <summary>
	''' Id of that container; together with _ParentType it locates the parent, and ToNodeBase passes
	''' it on as the node's Parent.
	''' </summary>
	Private _ParentId As Integer

	''' <summary>
	''' Upper bound for the length of Name; the Name setter does not enforce it.
	''' </summary>
	Public Const CONST_NAME_MAX_LENGTH As Integer = 255
	''' <summary>
	''' May hold Nothing until the first read, because the Name getter is what replaces Nothing with
	''' an empty string.
	''' </summary>
	Private _Name As String
	Private _Sorting As Integer

	Private _Purpose As String

	Private _Location As String

	''' <summary>
	''' Stored as the CommitteeStatus enum and serialized as its integer value, so the enum's
	''' numeric values must stay stable for stored XML to load back the same status.
	''' </summary>
	Private _Status As CommitteeStatus

	''' <summary>
	''' The template settings are plain integers; ToXml and FromXml copy them as they are and this
	''' class never looks them up.
	''' </summary>
	Private _InternalTemplateAgenda As Integer

	Private _InternalTemplateAgendaItem As Integer

	Private _InternalTemplateDecision As Integer

	Private _InternalTemplateOutbox As Integer

	''' <summary>
	''' Serialized under the attribute name templateDecisionInput in both ToXml and FromXml, so both
	''' sides must change together or the value is lost on a round trip.
	''' </summary>
	Private _TemplateDecisionOutput As Integer

	Private _InternalFormatLanguage As Integer

	''' <summary>
	''' The internal format and label strings have no initial value and stay Nothing until they are
	''' set or read from XML.
	''' </summary>
	Private _InternalWeekDayFormat As String

	Private _InternalDateFormat As String

	Private _InternalHoursFormat As String

	Private _InternalAgendaLabel As String

	Private _InternalMinutesLabel As String

	Private _InternalAgendaSupplementLabel As String

	Private _InternalDecisionLabel As String

	Private _InternalOpenLabel As String

	Private _InternalClosedLabel As String

	Private _InternalDoubleClosedLabel As String

	''' <summary>
	''' Starts as False and is read in FromXml only when the enableInternalPublishing attribute
	''' exists, so XML without it leaves internal publishing off.
	''' </summary>
	Private _EnableInternalPublishing As Boolean

	Private _EnableFirstAgendaPublishing As Boolean

	''' <summary>
	''' The external group mirrors the internal one field for field and is serialized the same way
	''' under external attribute names.
	''' </summary>
	Private _ExternalTemplateAgenda As Integer

	Private _ExternalTemplateAgendaItem As Integer

	Private _ExternalTemplateDecision As Integer

	Private _ExternalTemplateOutbox As Integer

	Private _ExternalFormatLanguage As Integer

	Private _ExternalWeekDayFormat As String

	Private _ExternalDateFormat As String

	Private _ExternalHoursFormat As String

	Private _ExternalAgendaLabel As String

	Private _ExternalMinutesLabel As String

	Private _ExternalAgendaSupplementLabel As String

	Private _ExternalDecisionLabel As String

	Private _ExternalOpenLabel As String

	Private _ExternalClosedLabel As String

	Private _ExternalDoubleClosedLabel As String

	''' <summary>
	''' Year bounds for external publishing, stored and serialized as plain integers; the shared
	''' RepublishExternally and RecreateExternalFoldersStructure calls take a single year instead.
	''' </summary>
	Private _ExternalPublishFromYear As Integer

	Private _ExternalPublishToYear As Integer

	''' <summary>
	''' Starts as False; XML without makeAlertsForParticipants keeps that value after FromXml.
	''' </summary>
	Private _MakeAlertsForParticipants As Boolean

	Private _DesktopAlerts As Boolean

	''' <summary>
	''' Starts as True, unlike the other flags, so an element that lacks journalizeAlerts still
	''' yields JournalizeAlerts = True after FromXml.
	''' </summary>
	Private _JournalizeAlerts As Boolean = True

	''' <summary>
	''' Also starts as True, for the same reason: a missing journalizeDesktopAlerts attribute leaves
	''' it on.
	''' </summary>
	Private _JournalizeDesktopAlerts As Boolean = True

	''' <summary>
	''' Read unconditionally in FromXml; when True, IsJobAvailable refuses Alerts_OnDemand.
	''' </summary>
	Private _HasContent As Boolean
	''' <summary>
	''' When False, IsJobAvailable refuses PublishExternal; FromXml sets it only if the attribute
	''' exists, otherwise it stays False.
	''' </summary>
	Private _EnableExternalPublishing As Boolean
	''' <summary>
	''' Set to an empty string by the constructor; ToXml writes it, but FromXml does not read it, so
	''' a deserialized committee always has an empty Tag.
	''' </summary>
	Private _Tag As String

	' MinutesLocation Open
	Private _MinutesLocationOpen_Id As Integer

	''' <summary>
	''' Each minutes location is an id plus node type pair; both are read from XML only when their
	''' attribute exists, otherwise the id stays 0 and the type keeps the enum's default value.
	''' </summary>
	Private _MinutesLocationOpen_NodeType As NodeType

	' MinutesLocation Closed
	Private _MinutesLocationClosed_Id As Integer

	Private _MinutesLocationClosed_NodeType As NodeType

	' MinutesLocation DoubleClosed
	Private _MinutesLocationDoubleClosed_Id As Integer

	Private _MinutesLocationDoubleClosed_NodeType As NodeType

#End Region

	''' <summary>
	''' Friend, so code outside the assembly gets instances through Create, FromXml or the
	''' provider's load calls.
	''' </summary>
	Friend Sub New(ByVal provider As Provider)

		MyBase.New(provider)

		' Ensures Tag is never Nothing on a new instance, which also covers instances built by
		' FromXml.
		Tag = String.Empty

	End Sub

#Region "Properties"
	''' <summary>
	''' Builds a tree node for this committee: the node gets this committee's Id, and both Parent
	''' and NodeType are taken from the parent fields, not from the committee itself.
	''' </summary>
	Public Overrides Function ToNodeBase() As Nodes.NodeBase
		Return New Nodes.AgendaNode(Me.Provider) With {.Id = Me.Id, .Parent = Me.ParentId, .NodeType = Me.ParentType}
	End Function
	Public Overrides Sub Reload()
	End Sub
	Public Property Id() As Integer
		Get
			Return _Id
		End Get
		Set(ByVal value As Integer)
			_Id = value
		End Set
	End Property

	Public Property ParentType() As NodeType
		Get
			Return _ParentType
		End Get
		Set(ByVal value As NodeType)
			_ParentType = value
		End Set
	End Property

	Public Property ParentId() As Integer
		Get
			Return _ParentId
		End Get
		Set(ByVal value As Integer)
			_ParentId = value
		End Set
	End Property

	Public Property Name() As String
		Get
			' Writes the empty string back into the field, so Name never returns Nothing;
			' assigning Nothing is allowed and is replaced again on the next read.
			If _Name Is Nothing Then _Name = String.Empty
			Return _Name
		End Get
		Set(ByVal value As String)
			_Name = value
		End Set
	End Property


	Public Property Sorting() As Integer
		Get
			Return _Sorting
		End Get
		Set(ByVal value As Integer)
			_Sorting = value
		End Set
	End Property

	''' <summary>
	''' Unlike Name, Purpose and Location may return Nothing, and ToXml receives that value as it
	''' is.
	''' </summary>
	Public Property Purpose() As String
		Get
			Return _Purpose
		End Get
		Set(ByVal value As String)
			_Purpose = value
		End Set
	End Property

	Public Property Location() As String
		Get
			Return _Location
		End Get
		Set(ByVal value As String)
			_Location = value
		End Set
	End Property

	Public Property Status() As CommitteeStatus
		Get
			Return _Status
		End Get
		Set(ByVal value As CommitteeStatus)
			_Status = value
		End Set
	End Property

	Public Property InternalTemplateAgenda() As Integer
		Get
			Return _InternalTemplateAgenda
		End Get
		Set(ByVal value As Integer)
			_InternalTemplateAgenda = value
		End Set
	End Property

	Public Property InternalTemplateAgendaItem() As Integer
		Get
			Return _InternalTemplateAgendaItem
		End Get
		Set(ByVal value As Integer)
			_InternalTemplateAgendaItem = value
		End Set
	End Property

	Public Property InternalTemplateDecision() As Integer
		Get
			Return _InternalTemplateDecision
		End Get
		Set(ByVal value As Integer)
			_InternalTemplateDecision = value
		End Set
	End Property

	Public Property InternalTemplateOutbox() As Integer
		Get
			Return _InternalTemplateOutbox
		End Get
		Set(ByVal value As Integer)
			_InternalTemplateOutbox = value
		End Set
	End Property

	Public Property TemplateDecisionOutput() As Integer
		Get
			Return _TemplateDecisionOutput
		End Get
		Set(ByVal value As Integer)
			_TemplateDecisionOutput = value
		End Set
	End Property

	Public Property InternalFormatLanguage() As Integer
		Get
			Return _InternalFormatLanguage
		End Get
		Set(ByVal value As Integer)
			_InternalFormatLanguage = value
		End Set
	End Property

	Public Property InternalWeekDayFormat() As String
		Get
			Return _InternalWeekDayFormat
		End Get
		Set(ByVal value As String)
			_InternalWeekDayFormat = value
		End Set
	End Property

	Public Property InternalDateFormat() As String
		Get
			Return _InternalDateFormat
		End Get
		Set(ByVal value As String)
			_InternalDateFormat = value
		End Set
	End Property

	Public Property InternalHoursFormat() As String
		Get
			Return _InternalHoursFormat
		End Get
		Set(ByVal value As String)
			_InternalHoursFormat = value
		End Set
	End Property

	Public Property InternalAgendaLabel() As String
		Get
			Return _InternalAgendaLabel
		End Get
		Set(ByVal value As String)
			_InternalAgendaLabel = value
		End Set
	End Property

	Public Property InternalMinutesLabel() As String
		Get
			Return _InternalMinutesLabel
		End Get
		Set(ByVal value As String)
			_InternalMinutesLabel = value
		End Set
	End Property

	Public Property InternalAgendaSupplementLabel() As String
		Get
			Return _InternalAgendaSupplementLabel
		End Get
		Set(ByVal value As String)
			_InternalAgendaSupplementLabel = value
		End Set
	End Property

	Public Property InternalDecisionLabel() As String
		Get
			Return _InternalDecisionLabel
		End Get
		Set(ByVal value As String)
			_InternalDecisionLabel = value
		End Set
	End Property

	Public Property InternalOpenLabel() As String
		Get
			Return _InternalOpenLabel
		End Get
		Set(ByVal value As String)
			_InternalOpenLabel = value
		End Set
	End Property

	Public Property InternalClosedLabel() As String
		Get
			Return _InternalClosedLabel
		End Get
		Set(ByVal value As String)
			_InternalClosedLabel = value
		End Set
	End Property

	Public Property InternalDoubleClosedLabel() As String
		Get
			Return _InternalDoubleClosedLabel
		End Get
		Set(ByVal value As String)
			_InternalDoubleClosedLabel = value
		End Set
	End Property

    Public Property EnableInternalPublishing As Boolean
        Get
            Return _EnableInternalPublishing
        End Get
        Set(value As Boolean)
            _EnableInternalPublishing = value
        End Set
    End Property

    Public Property EnableFirstAgendaPublishing As Boolean
        Get
            Return _EnableFirstAgendaPublishing
        End Get
        Set(value As Boolean)
            _EnableFirstAgendaPublishing = value
        End Set
    End Property

    Public Property ExternalTemplateAgenda() As Integer
        Get
            Return _ExternalTemplateAgenda
        End Get
        Set(ByVal value As Integer)
            _ExternalTemplateAgenda = value
        End Set
    End Property

    Public Property ExternalTemplateAgendaItem() As Integer
        Get
            Return _ExternalTemplateAgendaItem
        End Get
        Set(ByVal value As Integer)
            _ExternalTemplateAgendaItem = value
        End Set
    End Property

    Public Property ExternalTemplateDecision() As Integer
        Get
            Return _ExternalTemplateDecision
        End Get
        Set(ByVal value As Integer)
            _ExternalTemplateDecision = value
        End Set
    End Property

    Public Property ExternalTemplateOutbox() As Integer
        Get
            Return _ExternalTemplateOutbox
        End Get
        Set(ByVal value As Integer)
            _ExternalTemplateOutbox = value
        End Set
    End Property

    Public Property ExternalFormatLanguage() As Integer
        Get
            Return _ExternalFormatLanguage
        End Get
        Set(ByVal value As Integer)
            _ExternalFormatLanguage = value
        End Set
    End Property

    Public Property ExternalWeekDayFormat() As String
        Get
            Return _ExternalWeekDayFormat
        End Get
        Set(ByVal value As String)
            _ExternalWeekDayFormat = value
        End Set
    End Property

    Public Property ExternalDateFormat() As String
        Get
            Return _ExternalDateFormat
        End Get
        Set(ByVal value As String)
            _ExternalDateFormat = value
        End Set
    End Property

    Public Property ExternalHoursFormat() As String
        Get
            Return _ExternalHoursFormat
        End Get
        Set(ByVal value As String)
            _ExternalHoursFormat = value
        End Set
    End Property

    Public Property ExternalAgendaLabel() As String
        Get
            Return _ExternalAgendaLabel
        End Get
        Set(ByVal value As String)
            _ExternalAgendaLabel = value
        End Set
    End Property

    Public Property ExternalMinutesLabel() As String
        Get
            Return _ExternalMinutesLabel
        End Get
        Set(ByVal value As String)
            _ExternalMinutesLabel = value
        End Set
    End Property

    Public Property ExternalAgendaSupplementLabel() As String
        Get
            Return _ExternalAgendaSupplementLabel
        End Get
        Set(ByVal value As String)
            _ExternalAgendaSupplementLabel = value
        End Set
    End Property

    Public Property ExternalDecisionLabel() As String
        Get
            Return _ExternalDecisionLabel
        End Get
        Set(ByVal value As String)
            _ExternalDecisionLabel = value
        End Set
    End Property

    Public Property ExternalOpenLabel() As String
        Get
            Return _ExternalOpenLabel
        End Get
        Set(ByVal value As String)
            _ExternalOpenLabel = value
        End Set
    End Property

    Public Property ExternalClosedLabel() As String
        Get
            Return _ExternalClosedLabel
        End Get
        Set(ByVal value As String)
            _ExternalClosedLabel = value
        End Set
    End Property

    Public Property ExternalDoubleClosedLabel() As String
        Get
            Return _ExternalDoubleClosedLabel
        End Get
        Set(ByVal value As String)
            _ExternalDoubleClosedLabel = value
        End Set
    End Property

    Public Property ExternalPublishFromYear() As Integer
        Get
            Return _ExternalPublishFromYear
        End Get
        Set(ByVal value As Integer)
            _ExternalPublishFromYear = value
        End Set
    End Property

    Public Property ExternalPublishToYear() As Integer
		Get
			Return _ExternalPublishToYear
		End Get
		Set(ByVal value As Integer)
			_ExternalPublishToYear = value
		End Set
	End Property

	Public Property MakeAlertsForParticipants As Boolean
		Get
			Return _MakeAlertsForParticipants
		End Get
		Set(value As Boolean)
			_MakeAlertsForParticipants = value
		End Set
	End Property

	Public Property DesktopAlerts() As Boolean
		Get
			Return _DesktopAlerts
		End Get
		Set(value As Boolean)
			_DesktopAlerts = value
		End Set
	End Property

	Public Property JournalizeAlerts As Boolean
		Get
			Return _JournalizeAlerts
		End Get
		Set(value As Boolean)
			_JournalizeAlerts = value
		End Set
	End Property

	Public Property JournalizeDesktopAlerts() As Boolean
		Get
			Return _JournalizeDesktopAlerts
		End Get
		Set(value As Boolean)
			_JournalizeDesktopAlerts = value
		End Set
	End Property

	Public Property HasContent() As Boolean
		Get
			Return _HasContent
		End Get
		Set(ByVal value As Boolean)
			_HasContent = value
		End Set
	End Property

	Public Property EnableExternalPublishing() As Boolean
		Get
			Return _EnableExternalPublishing
		End Get
		Set(ByVal value As Boolean)
			_EnableExternalPublishing = value
		End Set
	End Property

	''' <summary>
	''' Empty after construction; see _Tag for how it behaves across XML.
	''' </summary>
	Public Property Tag() As String
		Get
			Return _Tag
		End Get
		Set(ByVal value As String)
			_Tag = value
		End Set
	End Property

	Public Property MinutesLocationOpen_Id() As Integer
		Get
			Return _MinutesLocationOpen_Id
		End Get
		Set(ByVal value As Integer)
			_MinutesLocationOpen_Id = value
		End Set
	End Property

	Public Property MinutesLocationOpen_NodeType() As NodeType
		Get
			Return _MinutesLocationOpen_NodeType
		End Get
		Set(ByVal value As NodeType)
			_MinutesLocationOpen_NodeType = value
		End Set
	End Property

	Public Property MinutesLocationClosed_Id() As Integer
		Get
			Return _MinutesLocationClosed_Id
		End Get
		Set(ByVal value As Integer)
			_MinutesLocationClosed_Id = value
		End Set
	End Property

	Public Property MinutesLocationClosed_NodeType() As NodeType
		Get
			Return _MinutesLocationClosed_NodeType
		End Get
		Set(ByVal value As NodeType)
			_MinutesLocationClosed_NodeType = value
		End Set
	End Property

	Public Property MinutesLocationDoubleClosed_Id() As Integer
		Get
			Return _MinutesLocationDoubleClosed_Id
		End Get
		Set(ByVal value As Integer)
			_MinutesLocationDoubleClosed_Id = value
		End Set
	End Property

	Public Property MinutesLocationDoubleClosed_NodeType() As NodeType
		Get
			Return _MinutesLocationDoubleClosed_NodeType
		End Get
		Set(ByVal value As NodeType)
			_MinutesLocationDoubleClosed_NodeType = value
		End Set
	End Property

#End Region

	''' <summary>
	''' Public entry point for a new, empty committee, since the constructor is Friend; it rejects a
	''' missing provider, which the constructor itself does not check.
	''' </summary>
	Public Shared Function Create(ByVal provider As Provider) As Committee
		If provider Is Nothing Then Throw New ArgumentNullException("provider")
		Return New Committee(provider)
	End Function

	''' <summary>
	''' Adds every property as an attribute on the element produced by the base class; FromXml
	''' accepts only an element named Committee and reads attributes by these exact names, so
	''' renaming one here means renaming it there too.
	''' </summary>
	Public Overrides Function ToXml(ByVal parentElement As XmlElement) As XmlElement
		' The base call creates the element from parentElement; the attributes below are then
		' added to it.
		Dim element As XmlElement = MyBase.ToXml(parentElement)

		SetAttribute(element, "id", Id)
		' Enum values are cast to Integer so the attribute holds a number that FromXml's
		' GetInteger can read back.
		SetAttribute(element, "parentType", CType(ParentType, Integer))
		SetAttribute(element, "parentId", ParentId)
		SetAttribute(element, "name", Name)
		SetAttribute(element, "sorting", Sorting)
		SetAttribute(element, "purpose", Purpose)
		SetAttribute(element, "location", Location)
		SetAttribute(element, "status", CType(Status, Integer))
		SetAttribute(element, "internalTemplateAgenda", InternalTemplateAgenda)
		SetAttribute(element, "internalTemplateAgendaItem", InternalTemplateAgendaItem)
		SetAttribute(element, "internalTemplateDecision", InternalTemplateDecision)
		SetAttribute(element, "internalTemplateOutbox", InternalTemplateOutbox)
		' Attribute name differs from the property name; FromXml reads the same key, so both must
		' stay in step.
		SetAttribute(element, "templateDecisionInput", TemplateDecisionOutput)
		SetAttribute(element, "internalFormatLanguage", InternalFormatLanguage)
		SetAttribute(element, "internalWeekDayFormat", InternalWeekDayFormat)
		SetAttribute(element, "internalDateFormat", InternalDateFormat)
		SetAttribute(element, "internalHoursFormat", InternalHoursFormat)
		SetAttribute(element, "internalAgendaLabel", InternalAgendaLabel)
		SetAttribute(element, "internalMinutesLabel", InternalMinutesLabel)
		SetAttribute(element, "internalAgendaSupplementLabel", InternalAgendaSupplementLabel)
		SetAttribute(element, "internalDecisionLabel", InternalDecisionLabel)
		SetAttribute(element, "internalOpenLabel", InternalOpenLabel)
		SetAttribute(element, "internalClosedLabel", InternalClosedLabel)
		SetAttribute(element, "internalDoubleClosedLabel", InternalDoubleClosedLabel)
		SetAttribute(element, "externalTemplateAgenda", ExternalTemplateAgenda)
		SetAttribute(element, "externalTemplateAgendaItem", ExternalTemplateAgendaItem)
		SetAttribute(element, "externalTemplateDecision", ExternalTemplateDecision)
		SetAttribute(element, "externalTemplateOutbox", ExternalTemplateOutbox)
		SetAttribute(element, "externalFormatLanguage", ExternalFormatLanguage)
		SetAttribute(element, "externalWeekDayFormat", ExternalWeekDayFormat)
		SetAttribute(element, "externalDateFormat", ExternalDateFormat)
		SetAttribute(element, "externalHoursFormat", ExternalHoursFormat)
		SetAttribute(element, "externalAgendaLabel", ExternalAgendaLabel)
		SetAttribute(element, "externalMinutesLabel", ExternalMinutesLabel)
		SetAttribute(element, "externalAgendaSupplementLabel", ExternalAgendaSupplementLabel)
		SetAttribute(element, "externalDecisionLabel", ExternalDecisionLabel)
		SetAttribute(element, "externalOpenLabel", ExternalOpenLabel)
		SetAttribute(element, "externalClosedLabel", ExternalClosedLabel)
		SetAttribute(element, "externalDoubleClosedLabel", ExternalDoubleClosedLabel)
		SetAttribute(element, "externalPublishFromYear", ExternalPublishFromYear)
		SetAttribute(element, "externalPublishToYear", ExternalPublishToYear)
		' Written out even though FromXml ignores it on the way back in.
		SetAttribute(element, "tag", Tag)
		' The flags from here on are written every time, but FromXml treats all of them except
		' hasContent as optional.
		SetAttribute(element, "hasContent", HasContent)
		SetAttribute(element, "makeAlertsForParticipants", MakeAlertsForParticipants)
		SetAttribute(element, "desktopAlerts", DesktopAlerts)
		SetAttribute(element, "journalizeAlerts", JournalizeAlerts)
		SetAttribute(element, "journalizeDesktopAlerts", JournalizeDesktopAlerts)
		SetAttribute(element, "enableExternalPublishing", EnableExternalPublishing)
		SetAttribute(element, "enableInternalPublishing", EnableInternalPublishing)
		SetAttribute(element, "enableFirstAgendaPublishing", EnableFirstAgendaPublishing)
		SetAttribute(element, "minutesLocationOpen_Id", MinutesLocationOpen_Id)
		SetAttribute(element, "minutesLocationOpen_NodeType", CType(MinutesLocationOpen_NodeType, Integer))
		SetAttribute(element, "minutesLocationClosed_Id", MinutesLocationClosed_Id)
		SetAttribute(element, "minutesLocationClosed_NodeType", CType(MinutesLocationClosed_NodeType, Integer))
		SetAttribute(element, "minutesLocationDoubleClosed_Id", MinutesLocationDoubleClosed_Id)
		SetAttribute(element, "minutesLocationDoubleClosed_NodeType", CType(MinutesLocationDoubleClosed_NodeType, Integer))
		Return element
	End Function

	''' <summary>
	''' Rebuilds a committee from an element made by ToXml. Properties are filled on a fresh
	''' instance, so any attribute the optional checks skip keeps the constructor or field default.
	''' </summary>
	Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As XmlElement) As Committee
		' The tag must equal the class name, Committee; for example, an element named AgendaNode
		' throws an ArgumentException that states the expected and actual names.
		If currentElement.Name <> GetType(Committee).Name Then Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(Committee).Name, currentElement.Name))

		' Starting from the constructor gives Tag = "", JournalizeAlerts = True and
		' JournalizeDesktopAlerts = True, which the optional reads below rely on.
		Dim committee As New Committee(provider)

		With committee
			.Id = SerializableObject.GetInteger(currentElement, "id")
			' The integer is converted to NodeType on assignment without a range check, so an
			' integer with no matching member becomes an undefined enum value instead of failing.
			.ParentType = SerializableObject.GetInteger(currentElement, "parentType")
			.ParentId = SerializableObject.GetInteger(currentElement, "parentId")
			.Name = SerializableObject.GetString(currentElement, "name")
			.Sorting = SerializableObject.GetInteger(currentElement, "sorting")
			.Purpose = SerializableObject.GetString(currentElement, "purpose")
			.Location = SerializableObject.GetString(currentElement, "location")
			.Status = SerializableObject.GetInteger(currentElement, "status")
			.InternalTemplateAgenda = SerializableObject.GetInteger(currentElement, "internalTemplateAgenda")
			.InternalTemplateAgendaItem = SerializableObject.GetInteger(currentElement, "internalTemplateAgendaItem")
			.InternalTemplateDecision = SerializableObject.GetInteger(currentElement, "internalTemplateDecision")
			.InternalTemplateOutbox = SerializableObject.GetInteger(currentElement, "internalTemplateOutbox")
			' Reads templateDecisionInput, the key ToXml writes for TemplateDecisionOutput.
			.TemplateDecisionOutput = SerializableObject.GetInteger(currentElement, "templateDecisionInput")
			.InternalFormatLanguage = SerializableObject.GetInteger(currentElement, "internalFormatLanguage")
			.InternalWeekDayFormat = SerializableObject.GetString(currentElement, "internalWeekDayFormat")
			.InternalDateFormat = SerializableObject.GetString(currentElement, "internalDateFormat")
			.InternalHoursFormat = SerializableObject.GetString(currentElement, "internalHoursFormat")
			.InternalAgendaLabel = SerializableObject.GetString(currentElement, "internalAgendaLabel")
            .InternalDecisionLabel = SerializableObject.GetString(currentElement, "internalDecisionLabel")
            .InternalMinutesLabel = SerializableObject.GetString(currentElement, "internalMinutesLabel")
            .InternalAgendaSupplementLabel = SerializableObject.GetString(currentElement, "internalAgendaSupplementLabel")
            .InternalOpenLabel = SerializableObject.GetString(currentElement, "internalOpenLabel")
            .InternalClosedLabel = SerializableObject.GetString(currentElement, "internalClosedLabel")
            .InternalDoubleClosedLabel = SerializableObject.GetString(currentElement, "internalDoubleClosedLabel")
            .ExternalTemplateAgenda = SerializableObject.GetInteger(currentElement, "externalTemplateAgenda")
            .ExternalTemplateAgendaItem = SerializableObject.GetInteger(currentElement, "externalTemplateAgendaItem")
            .ExternalTemplateDecision = SerializableObject.GetInteger(currentElement, "externalTemplateDecision")
            .ExternalTemplateOutbox = SerializableObject.GetInteger(currentElement, "externalTemplateOutbox")
            .ExternalTemplateDecision = SerializableObject.GetInteger(currentElement, "externalTemplateDecision")
            .ExternalFormatLanguage = SerializableObject.GetInteger(currentElement, "externalFormatLanguage")
            .ExternalWeekDayFormat = SerializableObject.GetString(currentElement, "externalWeekDayFormat")
            .ExternalDateFormat = SerializableObject.GetString(currentElement, "externalDateFormat")
            .ExternalHoursFormat = SerializableObject.GetString(currentElement, "externalHoursFormat")
            .ExternalAgendaLabel = SerializableObject.GetString(currentElement, "externalAgendaLabel")
            .ExternalDecisionLabel = SerializableObject.GetString(currentElement, "externalDecisionLabel")
            .ExternalMinutesLabel = SerializableObject.GetString(currentElement, "externalMinutesLabel")
            .ExternalAgendaSupplementLabel = SerializableObject.GetString(currentElement, "externalAgendaSupplementLabel")
            .ExternalOpenLabel = SerializableObject.GetString(currentElement, "externalOpenLabel")
            .ExternalClosedLabel = SerializableObject.GetString(currentElement, "externalClosedLabel")
            .ExternalDoubleClosedLabel = SerializableObject.GetString(currentElement, "externalDoubleClosedLabel")
            .ExternalPublishFromYear = SerializableObject.GetInteger(currentElement, "externalPublishFromYear")
            .ExternalPublishToYear = SerializableObject.GetInteger(currentElement, "externalPublishToYear")
            ' Attributes up to this one are read without a presence check; each one after it is
            ' read only if present, so older XML without them still loads.
            .HasContent = SerializableObject.GetBoolean(currentElement, "hasContent")
            ' Presence check keeps defaults for missing attributes: without desktopAlerts,
            ' DesktopAlerts stays False; without journalizeAlerts, JournalizeAlerts stays True.
            If currentElement.Attributes("makeAlertsForParticipants") IsNot Nothing Then
                .MakeAlertsForParticipants = SerializableObject.GetBoolean(currentElement, "makeAlertsForParticipants")
            End If
            If currentElement.Attributes("desktopAlerts") IsNot Nothing Then
                .DesktopAlerts = SerializableObject.GetBoolean(currentElement, "desktopAlerts")
            End If
            If currentElement.Attributes("journalizeAlerts") IsNot Nothing Then
                .JournalizeAlerts = SerializableObject.GetBoolean(currentElement, "journalizeAlerts")
            End If
            If currentElement.Attributes("journalizeDesktopAlerts") IsNot Nothing Then
                .JournalizeDesktopAlerts = SerializableObject.GetBoolean(currentElement, "journalizeDesktopAlerts")
            End If
            If currentElement.Attributes("enableExternalPublishing") IsNot Nothing Then
                .EnableExternalPublishing = SerializableObject.GetBoolean(currentElement, "enableExternalPublishing")
            End If
            If currentElement.Attributes("enableInternalPublishing") IsNot Nothing Then
                .EnableInternalPublishing = SerializableObject.GetBoolean(currentElement, "enableInternalPublishing")
            End If
            If currentElement.Attributes("enableFirstAgendaPublishing") IsNot Nothing Then
                .EnableFirstAgendaPublishing = SerializableObject.GetBoolean(currentElement, "enableFirstAgendaPublishing")
            End If
            ' The three minutes locations are checked attribute by attribute, so an XML element
            ' may carry an id without its node type and the type then keeps its default.
            If currentElement.Attributes("minutesLocationOpen_Id") IsNot Nothing Then
                .MinutesLocationOpen_Id = SerializableObject.GetInteger(currentElement, "minutesLocationOpen_Id")
            End If
            If currentElement.Attributes("minutesLocationOpen_NodeType") IsNot Nothing Then
                .MinutesLocationOpen_NodeType = SerializableObject.GetInteger(currentElement, "minutesLocationOpen_NodeType")
            End If
            If currentElement.Attributes("minutesLocationClosed_Id") IsNot Nothing Then
                .MinutesLocationClosed_Id = SerializableObject.GetInteger(currentElement, "minutesLocationClosed_Id")
            End If
            If currentElement.Attributes("minutesLocationClosed_NodeType") IsNot Nothing Then
                .MinutesLocationClosed_NodeType = SerializableObject.GetInteger(currentElement, "minutesLocationClosed_NodeType")
            End If
            If currentElement.Attributes("minutesLocationDoubleClosed_Id") IsNot Nothing Then
                .MinutesLocationDoubleClosed_Id = SerializableObject.GetInteger(currentElement, "minutesLocationDoubleClosed_Id")
            End If
            If currentElement.Attributes("minutesLocationDoubleClosed_NodeType") IsNot Nothing Then
                .MinutesLocationDoubleClosed_NodeType = SerializableObject.GetInteger(currentElement, "minutesLocationDoubleClosed_NodeType")
            End If
        End With

		Return committee
	End Function

    ''' <summary>
    ''' Persists the committee through the provider and returns whatever integer the provider's Save
    ''' gives back.
    ''' </summary>
    Public Overloads Shared Function Save(ByVal provider As Provider, ByVal committee As Committee) As Integer
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        Return provider.AgendaCommittee.Save(committee)
    End Function

    ''' <summary>
    ''' Removes the committee with the given id through the provider; nothing here checks that the
    ''' id exists.
    ''' </summary>
    Public Overloads Shared Sub Delete(ByVal provider As Provider, id As Integer)
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        provider.AgendaCommittee.Delete(id)
    End Sub

    ''' <summary>
    ''' Passes both name and id to the provider, which decides the Boolean result; the id lets the
    ''' provider tell an existing committee from a new one.
    ''' </summary>
    Public Overloads Shared Function CheckName(ByVal provider As Provider, name As String, id As Integer) As Boolean
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        Return provider.AgendaCommittee.CheckName(name, id)
    End Function

    ''' <summary>
    ''' Changes only the name of the stored committee through the provider, without loading or
    ''' saving the whole object.
    ''' </summary>
    Public Overloads Shared Sub UpdateName(ByVal provider As Provider, id As Integer, name As String)
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        provider.AgendaCommittee.UpdateName(id, name)
    End Sub


    ''' <summary>
    ''' Rejects a missing provider, then returns whatever committee object the provider's lookup
    ''' produces.
    ''' </summary>
    Public Overloads Shared Function LoadById(ByVal provider As Provider, ByVal id As Integer) As Committee
        If provider Is Nothing Then Throw New ArgumentException("provider")

        Return provider.AgendaCommittee.LoadById(id)
    End Function

    ''' <summary>
    ''' Returns the provider's list of committees as it is; no filtering happens here.
    ''' </summary>
    Public Overloads Shared Function LoadAll(ByVal provider As Provider) As GartaNiaObjectList(Of Committee)
        If provider Is Nothing Then Throw New ArgumentException("provider")

        Return provider.AgendaCommittee.LoadAll()
    End Function

    ''' <summary>
    ''' Loads all allowed committees.
    ''' </summary>
    Public Overloads Shared Function LoadAllAllowed(ByVal provider As Provider) As GartaNiaObjectList(Of Committee)
        ' Which committees count as allowed is decided by provider.AgendaCommittee; this method
        ' only checks the provider and passes the call on.
        If provider Is Nothing Then Throw New ArgumentException("provider")

        Return provider.AgendaCommittee.LoadAllAllowed()
    End Function


    ''' <summary>
    ''' Triggers external republishing of one committee for one year through the provider.
    ''' </summary>
    Public Overloads Shared Sub RepublishExternally(ByVal provider As Provider, ByVal id As Integer, year As Integer)
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        provider.AgendaCommittee.RepublishExternally(id, year)
    End Sub

    ''' <summary>
    ''' Asks the provider to rebuild the external folder structure of one committee for the given
    ''' year.
    ''' </summary>
    Public Overloads Shared Sub RecreateExternalFoldersStructure(ByVal provider As Provider, ByVal id As Integer, year As Integer)
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        provider.AgendaCommittee.RecreateExternalFoldersStructure(id, year)
    End Sub

    ''' <summary>
    ''' Passes the whole committee, the year and the caller's date and time to the provider, which
    ''' generates and stores the external HTML file.
    ''' </summary>
    Public Overloads Shared Sub GenerateAndSaveExternalHtmlFile(ByVal provider As Provider, committee As Committee, year As Integer, ByVal currentDateTime As Date)
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        provider.AgendaCommittee.GenerateAndSaveExternalHtmlFile(committee, year, currentDateTime)
    End Sub

    ''' <summary>
    ''' Defaults to True and refuses only two cases: Alerts_OnDemand when HasContent is True, and
    ''' PublishExternal when EnableExternalPublishing is False. For example, with HasContent = True,
    ''' Alerts_OnDemand gives False while Archive gives True.
    ''' </summary>
    Public Function IsJobAvailable(ByVal job As Job) As Boolean
        Select Case job
            ' No Return inside the Case when HasContent is False, so control falls through to the
            ' final Return True.
            Case Job.Alerts_OnDemand
                If Me.HasContent Then
                    Return False
                End If
            ' With external publishing enabled, this case also falls through to Return True.
            Case Job.PublishExternal
                If Me.EnableExternalPublishing = False Then Return False
        End Select
        Return True
    End Function

    ''' <summary>
    ''' Depends only on the job, not on this committee's state: the four listed jobs give True and
    ''' every other job gives the initial False of result.
    ''' </summary>
    Public Function IsJobAvailableForModuleAdmin(ByVal job As Job) As Boolean
        Dim result As Boolean
        ' A new list is built on each call; adding a job here makes it available to module
        ' administrators for every committee.
        Dim allowedJobs = New List(Of Job) From {
            Job.Committees_OnDemand,
            Job.Alerts_OnDemand,
            Job.Minutes_TakeOver,
            Job.Archive
        }

        If allowedJobs.Contains(job) Then
            result = True
        End If
        Return result
    End Function

    ''' <summary>
    ''' Returns a new list that is empty for most jobs and never Nothing. Alerts_OnDemand,
    ''' Minutes_TakeOver and Archive each need Agenda_Committees_CommitteeAdministrator.
    ''' Committees_OnDemand is allowed for module administrators but needs nothing here, so its list
    ''' is empty.
    ''' </summary>
    Public Function GetNeededPermissionsForJob(ByVal job As Job) As List(Of [Function])
        Dim result As New List(Of [Function])
        ' The non-short-circuit Or is harmless here because each operand is a plain comparison
        ' with no side effects.
        If job = Job.Alerts_OnDemand Or job = Job.Minutes_TakeOver Or job = Job.Archive Then
            result.Add([Function].Agenda_Committees_CommitteeAdministrator)
        End If
        Return result
    End Function

End Class
End Namespace
