Option Strict On


Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Nodes

Namespace Model.Providers

    ''' <summary>
    ''' Abstract contract for document versions. The loaders below each pick versions of one
    ''' document by their own rule: active, latest, draft or all.
    ''' </summary>
    Public MustInherit Class DocumentVersion
        Inherits ProviderBase(Of Model.DocumentVersion)

#Region "Contructor and Singleton"

        ''' <summary>
        ''' Base constructor of data provider.
        ''' </summary>
        ''' <param name="provider">Defines data provider.</param>
        ''' <remarks>
        ''' Has to be called by inherited child class.
        ''' </remarks>
        Public Sub New(provider As Provider)
            ' Passes the owning provider to the base so Provider is available to FromXml.
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Passes the shared Provider so rebuilt versions are tied to this provider.
        ''' </summary>
        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As Model.DocumentVersion
            Return Model.DocumentVersion.FromXml(Provider, currentElement)
        End Function

#End Region

#Region "Methods"

        Public MustOverride Function LoadById(id As Integer) As Model.DocumentVersion

        ''' <summary>
        ''' LoadActive, LoadLatest and LoadDraft take the document id, not a version id, and each
        ''' returns a single version.
        ''' </summary>
        Public MustOverride Function LoadActive(documentId As Integer) As Model.DocumentVersion

        Public MustOverride Function LoadLatest(documentId As Integer) As Model.DocumentVersion

        Public MustOverride Function LoadDraft(documentId As Integer) As Model.DocumentVersion

        Public MustOverride Function LoadAll(documentId As Integer) As GartaNiaObjectList(Of Model.DocumentVersion)

        ''' <summary>
        ''' Takes no filter, so the result spans every document at once.
        ''' </summary>
        Public MustOverride Function LoadAllForDocumentDataMove() As GartaNiaObjectList(Of Model.DocumentVersionForDocumentDataMove)

        ''' <summary>
        ''' The ids arrive as one String. Its format must match between caller and back-end, and the
        ''' back-end has to parse it.
        ''' </summary>
        Public MustOverride Sub UpdateDocumentData(idListDividedByComma As String)
        ''' <summary>
        ''' Set archived status active and make other statuses archived.
        ''' </summary>
        ''' <param name="documentId">Owner document id.</param>
        ''' <param name="version">Version which has been active.</param>
        Public MustOverride Function DocumentVersion_MakeActive(documentId As Integer, version As Integer) As Boolean
        ''' <remarks>
        ''' Statuses of other versions set as archived.
        ''' </remarks>
        Public MustOverride Sub MakeDraft(documentVersion As Model.DocumentVersion)
        ''' <remarks>
        ''' This is using only from internal a-activities.
        ''' </remarks>
        Public MustOverride Sub MakeDraft(documentVersionId As Integer, actionId As DocumentVersionLogAction, mergeRequired As Boolean)
        ''' <summary>
        ''' Publish document version.
        ''' </summary>
        ''' <param name="documentVersionId">Id of version to publish.</param>
        ''' <param name="actionId">Reason of publishing.</param>
        ''' <param name="mergeRequired">Need to create merge version after publish.</param>
        ''' <param name="changedOnDocumentFlow">Publish is owned by document flow.</param>
        ''' <returns>Old active version id.</returns>
        Public MustOverride Function Publish(documentVersionId As Integer, actionId As DocumentVersionLogAction, mergeRequired As Boolean, changedOnDocumentFlow As Boolean) As Integer

        ''' <summary>
        ''' Returns a String rather than a Boolean, so the outcome comes back as text.
        ''' </summary>
        Public MustOverride Function Rollback(documentVersionId As Integer, actionType As ActionType, description As String) As String

        ''' <summary>
        ''' A queue entry id is required alongside the version id.
        ''' </summary>
        Public MustOverride Sub Delete(documentVersionId As Integer, queueEntryId As Integer)
        ''' <remarks>
        ''' Save size to the chain of versions.
        ''' </remarks>
        Public MustOverride Sub SaveLatestVersionSize(documentId As Integer, size As Long)

        Public MustOverride Function Save(documentVersion As Model.DocumentVersion) As Integer

        ''' <summary>
        ''' The results come back through the ByRef majorVersion and minorVersion, which the call
        ''' can overwrite. actionType is passed so the next number can depend on the kind of change.
        ''' </summary>
        Public MustOverride Sub GetNextVersion(documentId As Integer, ByRef majorVersion As Integer, ByRef minorVersion As Integer, actionType As ActionType)

        ''' <summary>
        ''' Removes every version of one document, whereas Delete removes a single version.
        ''' </summary>
        Public MustOverride Sub DeleteAll(documentId As Integer)

        ''' <summary>
        ''' The default False is compiled into each caller. Passing True is the only way to ask for
        ''' the whole description to be replaced.
        ''' </summary>
        Public MustOverride Sub SaveDescription(documentVersionId As Integer, description As String, Optional replaceAllDescription As Boolean = False)

        Public MustOverride Function VerifyDocumentVersion(documentVersionId As Integer) As Boolean

        ''' <summary>
        ''' Takes the signing type and returns an Integer.
        ''' </summary>
        Public MustOverride Function SaveCertifiedBySigning(documentVersionId As Integer, signingType As SigningEnums.SigningType) As Integer

        Public MustOverride Function LoadLatestPublishFromLog(documentId As Integer) As Model.DocumentVersion

#End Region

    End Class

End Namespace
