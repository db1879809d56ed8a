' Decides whether a document may be signed or may carry a signing role type, and passes
' signing-role, envelope-usage and recycle-bin requests to the provider's Document service. The
' two static checks read only properties already on the Document and make no provider call. The
' provider wrappers refuse a null provider with ArgumentNullException, and the envelope-usage
' queries log provider failures and answer True instead of rethrowing. Each instance also builds
' and caches a diagnostic text, and the class declares a nested name/value pair type and several
' enums.
Imports System.Text
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Functions
Imports GartaNia.Fundamentals.Interfaces
Imports GartaNia.Fundamentals.Enums.FileEnums
Imports GartaNia.Fundamentals.Exceptions
Imports GartaNia.Fundamentals.Interfaces.Designer
Imports GartaNia.Fundamentals.Model.Basic.Attribute
Imports GartaNia.Fundamentals.Model.Designer.XamlControl
Imports GartaNia.Fundamentals.Model.Log
Imports GartaNia.Fundamentals.Model.Part
Imports GartaNia.Fundamentals.Model.Setting
Imports GartaNia.Fundamentals.TableDefinitions
Imports SigningEnums

Namespace Model
    Partial Public Class Document
        Inherits GartaNiaObject
        Implements ICustomData, IObjectWithParts, IObjectWithPermissions, IObjectWithOffline, IAddigionalLogArgumentsSupport, IObjectWithConversations, IEditableObject

#Region "Constants"

#End Region

#Region "Private members"
#End Region

#Region "Properties"

#Region "CPR"

        ''' <summary>
        ''' Returns True only when all of these hold: the lowercased extension is one of the four
        ''' listed, FileId is -1, Type is Letter, and the parent is a Case or an Envelope. A .docm
        ''' letter whose FileId is 5 yields False, and so does a .docm letter with FileId -1 under
        ''' any other parent type.
        ''' </summary>
        Public Shared Function IsSigningRoleTypeIdAllowed(document As Document) As Boolean
            If document Is Nothing Then Return False

            Dim resultBoolean = False

            Select Case document.Extension.ToLower
                Case LetterMergeDocument_Extension, ".docm", ".xlsx", ExcelReferencedMacroDocument_Extension
                    resultBoolean = True
            End Select

            ' The Else branch sets False whenever the extension, FileId or Type test fails, even
            ' if the extension matched.
            If resultBoolean AndAlso document.FileId = -1 AndAlso document.Type = Global.GartaNia.Fundamentals.Enums.DocumentType.Letter Then
                Select Case document.ParentType
                    Case NodeType.Case, NodeType.Envelope
                        resultBoolean = True
                    Case Else
                        resultBoolean = False
                End Select
            Else
                resultBoolean = False
            End If
            Return resultBoolean
        End Function

        ''' <summary>
        ''' Needs an extension accepted by IsSigningSupportedDocumentExtension and a Type of
        ''' Document or Template. A document with AgendaItemId above 0 is refused before the
        ''' extension is looked at.
        ''' </summary>
        Public Shared Function IsSigningAllowed(document As Document) As Boolean
            If document Is Nothing Then
                Return False
            End If
            If document.AgendaItemId > 0 Then Return False

            Dim resultBoolean = IsSigningSupportedDocumentExtension(document.Extension)
            If resultBoolean Then
                If document.Type = Global.GartaNia.Fundamentals.Enums.DocumentType.Document OrElse document.Type = Enums.DocumentType.Template Then
                    resultBoolean = True
                Else
                    resultBoolean = False
                End If
            Else
                resultBoolean = False
            End If
            Return resultBoolean
        End Function

        ''' <summary>
        ''' Instance form: it saves for this document's Id with user id 0 and, unlike the shared
        ''' overload, runs no negative-value check.
        ''' </summary>
        Public Sub SaveSigningRoleTypeId(newSigningRoleTypeId As Integer)
            Provider.Document.SaveSigningRoleTypeId(Id, newSigningRoleTypeId, 0)
        End Sub

        Public Shared Sub SaveSigningRoleTypeId(provider As Provider, documentId As Integer, newSigningRoleTypeId As Integer, Optional UserId As Integer = 0)
            ' For an Integer, Nothing is 0, so negative ids return silently while 0 and above are
            ' saved. Because this runs before the null check, a negative id with a null provider
            ' returns without throwing.
            If newSigningRoleTypeId < Nothing Then Exit Sub
            If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))
            provider.Document.SaveSigningRoleTypeId(documentId, newSigningRoleTypeId, UserId)
        End Sub

#End Region

#Region "Delete rule for used in active envelope / or not"

        <Obsolete("This method is obsolete. In case in future it will need, please fix SP Document_IsUsedInActiveEnvelope", False)>
        Public Shared Function IsUsedInActiveEnvelope(provider As Provider, documentId As Integer) As Boolean
            If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))
            ' Provider errors are logged, not rethrown. The function then treats the document as
            ' used and yields True.
            Try
                Return provider.Document.IsUsedInActiveEnvelope(documentId)
            Catch ex As Exception
                LogException.LogFromClient(provider, ex.ToString, True)
            End Try
            Return True
        End Function

        ''' <summary>
        ''' documentIds is one string carrying all the ids and goes to the provider unparsed. Null
        ''' or empty answers False without a provider call.
        ''' </summary>
        Public Shared Function AreUsedInActiveEnvelope(provider As Provider, documentIds As String) As Boolean
            If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))

            If String.IsNullOrEmpty(documentIds) Then
                Return False
            End If

            Try
                Return provider.Document.AreUsedInActiveEnvelope(documentIds)
            Catch ex As Exception
                LogException.LogFromClient(provider, ex.ToString, True)
            End Try

            ' Reached only after a logged exception. The documents are treated as used.
            Return True
        End Function

#End Region

#Region "Restore"

        ''' <summary>
        ''' Omitted optional arguments arrive as 0 and as the zero value of NodeType, and they are
        ''' forwarded to the provider unchanged.
        ''' </summary>
        Public Shared Function RestoreFromAutomaticDiscardingRecycleBin(provider As Provider, documentId As Integer, Optional parentId As Integer = Nothing, Optional parentType As NodeType = Nothing) As Boolean
            If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))
            Return provider.Document.RestoreFromAutomaticDiscardingRecycleBin(documentId, parentId, parentType)
        End Function

#End Region


        ''' <summary>
        ''' The text is built once and cached in _DebugGetString, so later reads return it even if
        ''' Id, Title or ConversationItems change. Assigning Nothing or an empty string makes the
        ''' next read rebuild it, and any other assigned value is returned as is. An exception while
        ''' reading the properties is appended to the text rather than thrown.
        ''' </summary>
        Property DebugGetString As String
            Get
                If String.IsNullOrEmpty(_DebugGetString) Then
                    Dim stbuilder As New System.Text.StringBuilder
                    Try
                        If Id > 0 Then
                            stbuilder.AppendLine($"DocumentId: {Id.ToString}")
                        End If
                        If Not String.IsNullOrEmpty(Number) Then
                            stbuilder.AppendLine($"Number: {Number}")
                        End If
                        If Not String.IsNullOrEmpty(Title) Then
                            stbuilder.AppendLine($"Title: {Title}")
                        End If
                        ' The Guid line is always written, so a built text is never empty and the
                        ' cache check above does not rebuild it on every read.
                        stbuilder.AppendLine($"Guid: {DebugGuidAndTimeCreate}")
                        If Not String.IsNullOrEmpty(Debug_CommentForDocument) Then
                            stbuilder.AppendLine($"Debug comment: {Debug_CommentForDocument}")
                        End If
                        If ConversationItems IsNot Nothing Then
                            stbuilder.AppendLine($"ConvItems: {ConversationItems.Count.ToString}")
                        Else
                            stbuilder.AppendLine("ConvItems: null")
                        End If

                    Catch ex As Exception
                        stbuilder.AppendLine(ex.ToString)
                    End Try
                    _DebugGetString = stbuilder.ToString
                End If
                Return _DebugGetString
            End Get
            Set(value As String)
                _DebugGetString = value
            End Set
        End Property

        ''' <summary>
        ''' Created on first read and then fixed for the instance, so every dump of one object shows
        ''' the same tag, e.g. 142305_ followed by 32 hex digits for an object first inspected at
        ''' 14:23:05.
        ''' </summary>
        ReadOnly Property DebugGuidAndTimeCreate As String
            Get
                If String.IsNullOrEmpty(_DebugGuidAndTimeCreate) Then
                    Try
                        Dim strGuidV4 = System.Guid.NewGuid.ToString.Replace("-", "")
                        Dim strStartTime = System.DateTime.Now.ToString("HHmmss")
                        _DebugGuidAndTimeCreate = $"{strStartTime}_{strGuidV4}"
                    Catch ex As Exception
                        ' A fixed marker stands in if generation throws, so the property still
                        ' returns a non-empty value.
                        _DebugGuidAndTimeCreate = "DEBUG_DEBUGGUIDANDTIMECREATE_IF_ERROR"
                    End Try
                End If
                Return _DebugGuidAndTimeCreate
            End Get
        End Property

        Property Debug_CommentForDocument As String
            Get
                Return _Debug_CommentForDocument
            End Get
            Set(value As String)
                _Debug_CommentForDocument = value
            End Set
        End Property

#End Region

        ''' <summary>
        ''' Title is returned directly, so a Nothing Title gives Nothing rather than an empty
        ''' string.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Me.Title
        End Function

        ''' <summary>
        ''' Holds a field name with its value; the parameterless constructor leaves both Nothing.
        ''' </summary>
        Public Class FieldValuePair
            Public FieldName As String
            Public Value As String

            Public Sub New()
            End Sub

            Public Sub New(fieldName As String, value As String)
                Me.FieldName = fieldName
                Me.Value = value
            End Sub

        End Class

        ''' <summary>
        ''' This enum and the ones after it give every member an explicit value, so reordering
        ''' members does not change the integers they convert to.
        ''' </summary>
        Public Enum ConvertType
            ConvertToHtml = 0
            ConvertToPdf = 1
            ConvertToBoth = 2
        End Enum

        Public Enum MergeType
            StandardMerge = 0
            PhraseMerge = 1
            DigitalMailMerge = 2
        End Enum

        Public Enum PathType
            ReadOnlyDraft = 0
            ReadOnlyPublished = 1
            CheckOut = 2
            SpecificVersionDraft = 3
            SpecificVersionPublished = 4
            SendTo = 5
            UseDefault = 6
            PdfPreview = 7
            DigitalMail = 8
            DigitalMailAttachment = 9
        End Enum

        Public Enum PhraseMergeTypeEnum
            NoMerge = 0
            MergeByMergeCode = 1
            MergeByCustomFieldValue = 2
        End Enum

        Public Enum TemplateLoadType
            MRU = 0
            RelatedToFileType = 1
        End Enum

        ''' <summary>
        ''' NotDeleted is 0, so a TypeDelete left at its default reads as not deleted.
        ''' </summary>
        Public Enum TypeDelete
            NotDeleted = 0
            DeletedInRecycleBin = 1
            DeletedPermanently = 2
        End Enum

    End Class

End Namespace
