' Imports a local file as a new document on the server and reports the outcome as a Boolean plus a
' ByRef error message. ImportDocument sets aside the document's linked picture and passes the
' document to SaveDocument. If a document comes back, it points the picture at the new record id.
' SaveDocument waits for the file to appear and clones the notes. It stamps the current user as
' creator, editor and publisher, creates the document from the uploaded file, then saves the
' cloned notes under the new id. The unique-title admin setting is read once and cached in shared
' state for all callers.
Imports System.Threading
Imports GartaNia.Client.CommonDocumentAction
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Exceptions
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Part
Imports GartaNia.Fundamentals.WebService
Imports GartaNia.Functions
Namespace Archiving
Public Class ArchiveDocument
    
    ''' <summary>
    ''' NotDefined means the setting has not been loaded yet. The first read of the property fills
    ''' this field and later reads reuse it. If the admin value itself is NotDefined, the lookup
    ''' repeats on every read.
    ''' </summary>
    Private Shared _UniqueDocumentTitlesSetting As Setting.SettingDropDownItemNew = Setting.SettingDropDownItemNew.NotDefined
    Private Shared ReadOnly Property UniqueDocumentTitlesSetting() As Setting.SettingDropDownItemNew
        Get
            If CInt(_UniqueDocumentTitlesSetting) = Setting.SettingDropDownItemNew.NotDefined Then
                _UniqueDocumentTitlesSetting = CType(Settings.AllSettings(Setting.SettingEnum.UniqueDocumentTitles).Value, Setting.DropDownValueNew).Value(Setting.TypeSetting.AdminSetting)
            End If
            Return _UniqueDocumentTitlesSetting
        End Get
    End Property

    ''' <summary>
    ''' Returns True only when a document was created. documentId is assigned only on that path, so
    ''' on failure it keeps the caller's value. Every exception is caught here and turned into False
    ''' with a message.
    ''' </summary>
    Public Shared Function ImportDocument(ByVal document As Model.Document,
                                          ByVal documentFileLocation As String,
                                          ByRef documentId As Integer,
                                          ByRef errorString As String,
                                          ByVal keepCheckedOut As Boolean,
                                          ByVal createDocumentType As CreateDocumentType,
                                          ByVal description As String) As Boolean

        errorString = String.Empty

        Try
            ' The picture is captured first because the document variable is then replaced by
            ' whatever SaveDocument returns.
            Dim linkedPicture As Model.LinkedPicture = document.LinkedPicture

            document = SaveDocument(document, documentFileLocation, errorString, keepCheckedOut, createDocumentType, description)

            ' The message is checked before the Nothing test, so SaveDocument's more specific text
            ' takes precedence over the generic label below.
            If Not String.IsNullOrEmpty(errorString) Then
                Return False
            End If
            If document Is Nothing Then
                errorString = Label.GetLabel("@Outlook_UnableCreateDocumentInGartaNia")
                Return False
            End If
            documentId = document.Id
            If linkedPicture IsNot Nothing Then
                ' The new id exists only after creation, so the picture can be relinked and saved
                ' only at this point.
                linkedPicture.RecordId = documentId
                linkedPicture.Save()
            End If
        Catch ex As Exception
            errorString = ex.ToString
            Return False
        End Try

        Return True
    End Function

    Private Shared Function SaveDocument(ByVal document As Model.Document,
                                         ByVal documentFileLocation As String,
                                         ByRef errorMessage As String,
                                         keepCheckedOut As Boolean,
                                         ByVal createDocumentType As CreateDocumentType,
                                         ByVal description As String) As Model.Document

        errorMessage = String.Empty

        ' Checks once, then up to 20 more times, sleeping 300 ms after each miss. A file that
        ' never appears therefore costs 21 checks and 20 sleeps (6000 ms) before the
        ' DocLocationCannotBeFound message.
        Dim fileExists = Global.GartaNia.Functions.File.FileExists(documentFileLocation)
        Dim maximumtries = 20
        Dim currentTry = 0
        While Not fileExists AndAlso currentTry < maximumtries
            fileExists = Global.GartaNia.Functions.File.FileExists(documentFileLocation)
            currentTry = currentTry + 1
            If Not fileExists Then
                Thread.Sleep(300)
            End If
        End While
        ' Notes are cloned before the create call replaces the document variable. The clones are
        ' saved later under the new id.
        Dim notes = New Model.GartaNiaObjectList(Of Model.Note)()
        If document.Notes IsNot Nothing Then
            For Each note As Model.Note In document.Notes
                notes.Add(note.Clone())
            Next
        End If

        If fileExists Then
            document.CreatedBy = MyApplication.Provider.UserId
            document.LastEditedBy = MyApplication.Provider.UserId
            document.PublishedBy = MyApplication.Provider.UserId

            CheckAndChangeNameIfNeeded(document, UniqueDocumentTitlesSetting)
            Try
                ' The document passed in is replaced by the created one. If this call throws, the
                ' variable still holds the input document, which the error handling below can use
                ' for its title.
                document = GartaNia.Fundamentals.Model.Document.CreateDocumentFromUploadedOfficeFile(
                                MyApplication.Provider,
                                document,
                                documentFileLocation,
                                String.Empty,
                                        System.Globalization.CultureInfo.CurrentCulture.Name,
                                True,
                                        GartaNia.Fundamentals.Model.Part.Part.CopyPartsFromDocumentToParentFile.NoCopy,
                                        keepCheckedOut,
                                        createDocumentType,
                                        description)

                ' An id of -2 from the create call is reported as lacking permission to create
                ' documents.
                If document IsNot Nothing AndAlso document.Id = -2 Then
                    errorMessage = Label.GetLabel("@General_NoPermissionCreatingDocuments")
                    Return Nothing
                End If
                ' Notes are saved only for a positive id, so a document without a real record gets
                ' none attached.
                If document IsNot Nothing AndAlso document.Id > 0 AndAlso notes IsNot Nothing AndAlso notes.Count > 0 Then
                    For Each note As Model.Note In notes
                        note.RecordId = document.Id
                        If note.RecordId > 0 Then
                            note.Save()
                        End If
                    Next
                End If
            Catch ex As RequestMaxLengthExceedException
                If document IsNot Nothing Then
                    errorMessage = ex.GetNiceExcptionMessage(document.Title)
                Else
                    errorMessage = ex.GetNiceExcptionMessage()
                End If
                Return Nothing
            Catch ex As SourceFileNoFoundException
                errorMessage = ex.GetNiceExceptionMessage()
                Return Nothing
            Catch ex As Fundamentals.Exceptions.ServerException
                ' A missing parent gets a readable label plus the server's message; any other
                ' server error returns the full exception text.
                If ex.ServerException.ExceptionType = "ParentIsMissingException" Then
                    errorMessage = Label.GetLabel("@General_UnableCreateDocument") + vbNewLine + ex.ServerException.Message
                Else
                    errorMessage = ex.ToString
                End If
                Return Nothing
            Catch ex As Exception
                errorMessage = ex.ToString
                Return Nothing
            End Try
            ' The create call returned Nothing without throwing, so a generic failure message is
            ' set before Nothing is returned.
            If document Is Nothing Then
                errorMessage = Label.GetLabel("@Outlook_UnableCreateDocumentInGartaNia")
            End If
            Return document
        Else
            errorMessage = Label.GetLabel("@General_DocLocationCannotBeFound")
            Return Nothing
        End If
    End Function

End Class
End Namespace
