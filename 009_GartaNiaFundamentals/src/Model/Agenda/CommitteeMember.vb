' Holds one committee membership: the member's kind (MemberType), the user, group and function
' ids, three access flags, a display position and a mail-on-publish preference. Instances come
' from Create, FromXml or LoadByCommitteeId. The shared data methods check the provider and then
' pass the work to provider.AgendaCommitteeMember. ToXml and FromXml use the same attribute names,
' so a member round-trips through XML. This ToXml writes no thumbnail; the thumbnail is fetched
' lazily on first read instead.
Option Strict On
Option Explicit On
Option Infer Off


Imports System.Drawing
Imports System.Xml

Namespace Model.Agenda

    Public Class CommitteeMember
        Inherits GartaNiaObject

#Region "Properties"

        Public Property Id() As Integer
        Public Property CommiteeId() As Integer
        Public Property MemberType() As Enums.AgendaMemberType
        Public Property UserId() As Integer
        Public Property GroupId() As Integer
        Public Property FunctionId() As Integer
        Public Property AccessOpen() As Boolean
        Public Property AccessClosed() As Boolean
        Public Property AccessDoubleClosed() As Boolean
        Public Property Sorting() As Integer

        Public Property MemberName() As String
        Public Property FunctionName() As String
        Public Property RoleString() As String

        ''' <summary>
        ''' Records that the lazy picture lookup has already been tried, so a user without a picture
        ''' does not cause a new query on every read.
        ''' </summary>
        Private Property ThumbImageIsLoaded() As Boolean
        Private _ThumbImage As Bitmap
        Public Property ThumbImage() As Bitmap
            Get
                ' Loads only when no image is cached, no earlier attempt was made and UserId is
                ' positive. An image assigned through the setter is returned unchanged.
                If _ThumbImage Is Nothing AndAlso Not ThumbImageIsLoaded AndAlso UserId > 0 Then
                    ' Only User and User_Proxy members have a personal picture. For any other
                    ' member type the getter returns Nothing and does not mark the load as
                    ' attempted.
                    If MemberType = Enums.AgendaMemberType.User OrElse MemberType = Enums.AgendaMemberType.User_Proxy Then
                        ' The flag is set before the lookup. Even if the lookup yields Nothing,
                        ' later reads skip the query.
                        ThumbImageIsLoaded = True
                        _ThumbImage = LinkedPicture.GetThumbImage(Provider, Enums.TableId.User, UserId)
                    End If
                End If
                Return _ThumbImage
            End Get
            Set(ByVal value As Bitmap)
                _ThumbImage = value
            End Set
        End Property

        ''' <summary>
        ''' Defaults to None, which IsSendEmailNotificationOnPublish treats as no mail for every
        ''' document type. FromXml keeps this default when the attribute is absent.
        ''' </summary>
        Public Property EmailNotification() As Enums.AgendaMemberEmailNotification = Enums.AgendaMemberEmailNotification.None

#End Region

#Region "Constructor"

        Friend Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

#End Region

#Region "Methods"

        ''' <summary>
        ''' Currently Reload of sub-object not supported.
        ''' </summary>
        Public Overrides Sub Reload()
        End Sub

        ''' <summary>
        ''' Builds a tree node that carries only this member's Id and MemberName; no other field is
        ''' copied onto it.
        ''' </summary>
        Public Overrides Function ToNodeBase() As Nodes.NodeBase
            Return New Nodes.AgendaNode(Provider) With {
                .Id = Me.Id,
                .Name = Me.MemberName
            }
        End Function

        ''' <summary>
        ''' Shadows the base Clone only to return a typed CommitteeMember; the copy itself is made
        ''' by the base class.
        ''' </summary>
        Public Shadows Function Clone() As CommitteeMember
            Return DirectCast(MyBase.Clone, CommitteeMember)
        End Function

#End Region

#Region "Shared Methods"

        ''' <summary>
        ''' Factory for a new, unsaved member. Unlike the Friend constructor, it rejects a missing
        ''' provider with ArgumentNullException.
        ''' </summary>
        Public Shared Function Create(ByVal provider As Provider) As CommitteeMember

            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return New CommitteeMember(provider)
        End Function

#End Region

#Region "XML"

        Public Overrides Function ToXml(ByVal parentElement As XmlElement) As XmlElement
            Dim currentElement As XmlElement = MyBase.ToXml(parentElement)

            ' These attribute names must match the ones FromXml reads, including the key spelled
            ' commiteeId. Renaming one side alone silently drops that value on load.
            SetAttribute(currentElement, "id", Id)
            SetAttribute(currentElement, "commiteeId", CommiteeId)
            ' Enums are written as their integer value and cast back in FromXml, so renumbering
            ' AgendaMemberType or AgendaMemberEmailNotification changes the meaning of stored XML.
            SetAttribute(currentElement, "memberType", CInt(MemberType))
            SetAttribute(currentElement, "userId", UserId)
            SetAttribute(currentElement, "groupId", GroupId)
            SetAttribute(currentElement, "functionId", FunctionId)
            SetAttribute(currentElement, "accessOpen", AccessOpen)
            SetAttribute(currentElement, "accessClosed", AccessClosed)
            SetAttribute(currentElement, "accessDoubleClosed", AccessDoubleClosed)
            SetAttribute(currentElement, "memberName", MemberName)
            SetAttribute(currentElement, "functionName", FunctionName)
            SetAttribute(currentElement, "roleString", RoleString)
            SetAttribute(currentElement, "sorting", Me.Sorting)

            SetAttribute(currentElement, "emailNotification", CInt(Me.EmailNotification))

            Return currentElement
        End Function

        Public Shared Function FromXml(provider As Provider, currentElement As XmlElement) As CommitteeMember

            ' The element name must equal the class name exactly and case-sensitively, e.g.
            ' CommitteeMember. Any other tag throws ArgumentException before any attribute is
            ' read.
            If Not currentElement.Name = GetType(CommitteeMember).Name Then
                Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(CommitteeMember).Name, currentElement.Name))
            End If

            Dim instance As New CommitteeMember(provider)

            With instance
                .Id = GetInteger(currentElement, "id")
                .CommiteeId = GetInteger(currentElement, "commiteeId")
                .MemberType = CType(GetInteger(currentElement, "memberType"), Enums.AgendaMemberType)
                .UserId = GetInteger(currentElement, "userId")
                .GroupId = GetInteger(currentElement, "groupId")
                .FunctionId = GetInteger(currentElement, "functionId")
                .AccessOpen = GetBoolean(currentElement, "accessOpen")
                .AccessClosed = GetBoolean(currentElement, "accessClosed")
                .AccessDoubleClosed = GetBoolean(currentElement, "accessDoubleClosed")
                .MemberName = GetString(currentElement, "memberName")
                .FunctionName = GetString(currentElement, "functionName")
                .RoleString = GetString(currentElement, "roleString")

                ' Sorting and emailNotification are read only when present. XML without them still
                ' loads, leaving Sorting at 0 and EmailNotification at None.
                If currentElement.Attributes("sorting") IsNot Nothing Then
                    .Sorting = GetInteger(currentElement, "sorting")
                End If

                If currentElement.HasAttribute("emailNotification") Then
                    .EmailNotification = CType(GetInteger(currentElement, "emailNotification"), Enums.AgendaMemberEmailNotification)
                End If

            End With
            Return instance
        End Function

#End Region

#Region "Data Access"

        ''' <summary>
        ''' Returns whatever integer the provider's Save yields for the member passed in.
        ''' </summary>
        Public Shared Function Save(provider As Provider, committee As CommitteeMember) As Integer
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.AgendaCommitteeMember.Save(committee)
        End Function

        Public Shared Function LoadByCommitteeId(provider As Provider, committeeId As Integer) As GartaNiaObjectList(Of CommitteeMember)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.AgendaCommitteeMember.LoadByCommiteeId(committeeId)
        End Function

        Public Shared Sub Delete(provider As Provider, memberId As Integer)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            provider.AgendaCommitteeMember.Delete(memberId)
        End Sub

        ''' <summary>
        ''' Two overloads exist: this one updates one member's position by id, and the next one
        ''' hands a whole list to the provider in a single call.
        ''' </summary>
        Public Shared Sub SaveSorting(provider As Provider, memberId As Integer, sorting As Integer)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            provider.AgendaCommitteeMember.SaveSorting(memberId, sorting)
        End Sub

        Public Shared Sub SaveSorting(provider As Provider, membersList As GartaNiaObjectList(Of CommitteeMember))
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            provider.AgendaCommitteeMember.SaveSorting(membersList)
        End Sub

#End Region

        ''' <summary>
        ''' Decides whether this member gets mail when a document of the given type is published.
        ''' All covers agenda, appendix and minutes. AllAgendas_NoAppendix_NoMinutes covers
        ''' AgendaAgenda only.
        ''' </summary>
        Public Function IsSendEmailNotificationOnPublish(generateType As Enums.NodeType) As Boolean

            Dim result As Boolean
            ' Only the three publishable document types set result; any other NodeType returns the
            ' default False. Example: with AllAgendas_NoAppendix_NoMinutes, AgendaAgenda gives
            ' True but AgendaAppendix gives False, and with None every case gives False.
            Select Case generateType
                Case Enums.NodeType.AgendaAgenda
                    result = (Me.EmailNotification = Enums.AgendaMemberEmailNotification.All OrElse
                        Me.EmailNotification = Enums.AgendaMemberEmailNotification.AllAgendas_NoAppendix_NoMinutes)
                Case Enums.NodeType.AgendaAppendix
                    result = (Me.EmailNotification = Enums.AgendaMemberEmailNotification.All)
                Case Enums.NodeType.AgendaMinutes
                    result = (Me.EmailNotification = Enums.AgendaMemberEmailNotification.All)
            End Select

            Return result

        End Function

    End Class

End Namespace
