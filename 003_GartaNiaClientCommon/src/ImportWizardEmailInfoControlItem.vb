' Represents one already-archived email as a row with its subject and a link that opens the
' archive location in GartaNia. Assigning Email looks up the destination log by the mail's first
' key, then by its second. The constructor assigns Email before calling UpdateControls, so the
' labels reflect that lookup. Clicking the link builds a gartania: URI from the log, preferring
' the document number, else the case number or folder id, using the Get helpers backed by the
' file, folder and document caches. Every lookup failure is written to the Outlook exception log
' and to Track, then swallowed.
Imports GartaNia.Functions

Public Class ImportWizardEmailInfoControlItem
    Inherits Client.UserInterface.BaseClasses.GartaNiaBaseControl

    ''' <summary>
    ''' Shared across instances and recomputed on each Track call.
    ''' </summary>
    Private Shared TrackPath As String = ""


#Region " Properties "

    Private _Email As ImportOutlookMessages.Mail
    Public Property Email() As ImportOutlookMessages.Mail
        Get
            Return _Email
        End Get
        Set(ByVal value As ImportOutlookMessages.Mail)
            _Email = value
            ' The lookup runs only when there is at least one key; EmailKey returns an empty list
            ' when Email is Nothing.
            If EmailKey IsNot Nothing AndAlso EmailKey.Count > 0 Then
                Try
                    _EmailDestinationLog = Fundamentals.Model.Email.DestinationLog.LoadByEmailKey(MyApplication.Provider, EmailKey(0))
                    ' The second key is tried only if the first found no log and a second key
                    ' exists. For example, keys {A, B} with no log for A load the log for B.
                    If _EmailDestinationLog Is Nothing AndAlso EmailKey.Count > 1 Then
                        _EmailDestinationLog = Fundamentals.Model.Email.DestinationLog.LoadByEmailKey(MyApplication.Provider, EmailKey(1))
                    End If
                Catch ex As Exception
                    ' The error stays available to callers through Exception, and the log is
                    ' cleared so the item counts as not archived.
                    _Exception = ex
                    _EmailDestinationLog = Nothing
                    Fundamentals.Model.Log.LogException.LogFromOutlook(MyApplication.Provider, ex.ToString, True)
                    Track("ImportWizardEmailInfoControlItem - EmailDestinationLog not loaded: " & ex.ToString)
                End Try
            Else
                ' No keys, or a Nothing key list, means the email is treated as not archived.
                _EmailDestinationLog = Nothing
            End If
        End Set
    End Property

    Public ReadOnly Property EmailKey() As Fundamentals.Model.GartaNiaObjectList(Of String)
        Get
            If Email IsNot Nothing Then
                Return Email.EmailKey
            Else
                ' Returns a fresh empty list instead of Nothing, so callers can test Count
                ' directly.
                Return New Fundamentals.Model.GartaNiaObjectList(Of String)
            End If
        End Get
    End Property

    Public ReadOnly Property EmailSubject() As String
        Get
            If Email IsNot Nothing Then
                Return Email.Subject
            Else
                Return String.Empty
            End If
        End Get
    End Property

    Private _Exception As Exception
    Public ReadOnly Property Exception() As Exception
        Get
            Return _Exception
        End Get
    End Property

    Private _EmailDestinationLog As Fundamentals.Model.Email.DestinationLog
    Public ReadOnly Property EmailDestinationLog() As Fundamentals.Model.Email.DestinationLog
        Get
            Return _EmailDestinationLog
        End Get
    End Property

    Private _ParentFile As Fundamentals.Model.File
    Private ReadOnly Property ParentFile() As Fundamentals.Model.File
        Get
            ' Lazy: a Nothing result is not remembered, so each access retries GetDestinationFile.
            If _ParentFile Is Nothing Then
                _ParentFile = GetDestinationFile()
            End If
            Return _ParentFile
        End Get
    End Property

#End Region

#Region " Constructors "

    Public Sub New()
        InitializeComponent()
        EmailSubjectLabel.Font = SegoeFont
        ViewInGartaNiaLinkLabel.Font = SegoeFont
    End Sub

    Public Sub New(ByVal email As ImportOutlookMessages.Mail)
        Me.New()
        Me.Email = email
        ' Skipped in the designer or without a shared provider, which leaves the labels in their
        ' designer state.
        If Me.DesignMode = False AndAlso Fundamentals.Model.Settings.SharedProvider IsNot Nothing Then
            UpdateControls()
        End If
    End Sub
#End Region

#Region " Public Methods "

    Public Sub HideSubjectLabel()
        EmailSubjectLabel.Visible = False
    End Sub

    Public Sub ShowSubjectLabel()
        EmailSubjectLabel.Visible = True
    End Sub

#End Region

#Region " Private Methods "

    Private Sub UpdateControls()
        ' Without a log, both labels are hidden; the container disposes such items anyway.
        If EmailDestinationLog Is Nothing Then
            EmailSubjectLabel.Visible = False
            ViewInGartaNiaLinkLabel.Visible = False
        Else
            EmailSubjectLabel.Visible = True
            ViewInGartaNiaLinkLabel.Visible = True
            EmailSubjectLabel.Text = EmailSubject
            ' A positive DocumentId picks the ViewInDN text, matching the document branch that
            ' GenerateDnoLink takes for the same log.
            If EmailDestinationLog IsNot Nothing AndAlso EmailDestinationLog.DocumentId > 0 Then
                ViewInGartaNiaLinkLabel.Text = Label.GetLabel("@General_ViewInDN")
            Else
                ViewInGartaNiaLinkLabel.Text = Label.GetLabel("@General_ViewInGartaNia")
            End If
        End If
        Refresh()
    End Sub

    Private Sub ViewInGartaNiaLinkLabel_LinkClicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewInGartaNiaLinkLabel.LinkClicked
        Dim dnoLink As String = GenerateDnoLink()
        ' The link is empty when a lookup failed or when TableId is neither File nor FileFolder;
        ' in that case nothing is launched.
        If String.IsNullOrEmpty(dnoLink) = False Then
            Try
                ' Passes the URI to the shell, so it depends on a handler registered for the
                ' gartania scheme; failures are logged, not shown to the user.
                System.Diagnostics.Process.Start(dnoLink)
            Catch ex As Exception
                Fundamentals.Model.Log.LogException.LogFromOutlook(MyApplication.Provider, ex.ToString, True)
                Track("ImportWizardEmailInfoControlItem - link does not work: " & ex.ToString)
            End Try
        End If
    End Sub

    Private Function GetDestinationFile() As Fundamentals.Model.File
        Try
            ' File records load the file by RecordId. FileFolder records load the folder, then its
            ' parent file by FileId. Any other TableId, a missing folder or an exception ends the
            ' function with its default Nothing.
            Select Case EmailDestinationLog.TableId
                Case Fundamentals.Enums.TableId.File
                    Return FileCache.LoadFileById(MyApplication.Provider, EmailDestinationLog.RecordId)
                Case Fundamentals.Enums.TableId.FileFolder
                    Dim fileFolder As Fundamentals.Model.FileFolder = FileFolderCache.LoadFileFolderById(MyApplication.Provider, EmailDestinationLog.RecordId)
                    If fileFolder IsNot Nothing Then
                        Return FileCache.LoadFileById(MyApplication.Provider, fileFolder.FileId)
                    End If
            End Select
        Catch ex As Exception
            Fundamentals.Model.Log.LogException.LogFromOutlook(MyApplication.Provider, ex.ToString, True)
            Track("ImportWizardEmailInfoControlItem - DestinationFile not loaded: " & ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' A positive DocumentId takes precedence over TableId. For example, folder Id 17 gives
    ''' "gartania:/LocateFolderId=17". A lookup returning Nothing throws on .Number or .Id and ends
    ''' in the catch, so the result is an empty string.
    ''' </summary>
    Private Function GenerateDnoLink() As String
        Dim link As String = String.Empty
        Try
            If EmailDestinationLog.DocumentId > 0 Then
                Dim document As Fundamentals.Model.Document = GetDestinationDocument()
                link = String.Format("gartania:/LocateDocumentNumber={0}", document.Number)
            Else
                Select Case EmailDestinationLog.TableId
                    Case Fundamentals.Enums.TableId.File
                        Dim file As Fundamentals.Model.File = GetDestinationFile()
                        link = String.Format("gartania:/LocateCaseNumber={0}", file.Number)
                    Case Fundamentals.Enums.TableId.FileFolder
                        Dim fileFolder As Fundamentals.Model.FileFolder = GetDestinationFileFolder()
                        link = String.Format("gartania:/LocateFolderId={0}", fileFolder.Id)
                End Select
            End If
        Catch ex As Exception
            Fundamentals.Model.Log.LogException.LogFromOutlook(MyApplication.Provider, ex.ToString, True)
            Track("ImportWizardEmailInfoControlItem - DnoLink not generated: " & ex.ToString)
        End Try

        Return link
    End Function

    Private Function GetDestinationFileFolder() As Fundamentals.Model.FileFolder
        Try
            ' Returns Nothing when the load throws.
            Return FileFolderCache.LoadFileFolderById(MyApplication.Provider, EmailDestinationLog.RecordId)
        Catch ex As Exception
            Fundamentals.Model.Log.LogException.LogFromOutlook(MyApplication.Provider, ex.ToString, True)
            Track("ImportWizardEmailInfoControlItem - DestinationFileFolder not loaded: " & ex.ToString)
        End Try
    End Function

    Private Function GetDestinationDocument() As Fundamentals.Model.Document
        Try
            ' Looks up by DocumentId rather than RecordId, and returns Nothing when the load
            ' throws.
            Return DocumentCache.LoadDocumentById(MyApplication.Provider, EmailDestinationLog.DocumentId)
        Catch ex As Exception
            Fundamentals.Model.Log.LogException.LogFromOutlook(MyApplication.Provider, ex.ToString, True)
            Track("ImportWizardEmailInfoControlItem - DestinationDocument not loaded: " & ex.ToString)
        End Try
    End Function

#End Region

    Public Shared Sub Track(ByVal message As String)
        Try
            ' Follows the same rules as the container's Track: it writes only when addin_track.txt
            ' already exists beside the assembly, and it swallows every error.
            TrackPath = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location), "addin_track.txt")
            If GartaNia.Functions.File.FileExists(TrackPath) = True Then
                System.IO.File.AppendAllText(TrackPath, System.DateTime.Now.ToString("MM/dd/yyyy hh:mm:ss.fff tt") & " : " & message & vbCrLf)
            End If
        Catch ex As Exception

        End Try
    End Sub

End Class
