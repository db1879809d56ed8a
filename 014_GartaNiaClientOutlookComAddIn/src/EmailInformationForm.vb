' Shows where an Outlook email was archived, starting from a list of email keys and the add-in
' module. The destination log is loaded lazily and cached. The parent file is then resolved from
' it, either directly or through a file folder. The constructor fills the labels and then the
' found or not-found panel from that cached data. The link click turns the same log into a
' gartania: URI for a document, file or folder and hands it to the shell. Most steps are bracketed
' by StartOperationLog and WriteOperationLog on the add-in module.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Email
Imports GartaNia.Functions

Public Class EmailInformationForm

#Region "Constructors"

    Public Sub New(emailKey As GartaNiaObjectList(Of String), addinModule As AddinModule)
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ' Apply style and language
        DevComponents.DotNetBar.StyleManager.ChangeStyle(CommonFunctions.ConvertStyleToDevComponentsStyle(Common.MyApplication.ApplicationUserPreferences.Style), Color.Empty)
        ' Assigning EmailKey clears both cached lookups. AddinModule must be set before
        ' LoadLabels, because LoadLabels reads EmailDestinationLog, whose getter calls
        ' AddinModule.StartOperationLog.
        Me.EmailKey = emailKey
        Me.AddinModule = addinModule
        ' LoadLabels triggers the first destination log load, so UpdateInfoLabel normally reuses
        ' the cached result instead of querying again.
        LoadLabels()
        UpdateInfoLabel()

    End Sub

#End Region

#Region "Properties"

    Private Property AddinModule As AddinModule

    ''' <summary>
    ''' The setter resets the cached destination log and parent file so they are reloaded for the
    ''' new keys. The getter replaces Nothing with an empty list, so callers never get Nothing.
    ''' </summary>
    Public Property EmailKey As GartaNiaObjectList(Of String)
        Set(value As GartaNiaObjectList(Of String))
            _EmailKey = value
            _EmailDestinationLog = Nothing
            _ParentFile = Nothing
        End Set
        Get
            If _EmailKey Is Nothing Then
                _EmailKey = New GartaNiaObjectList(Of String)
            End If
            Return _EmailKey
        End Get
    End Property
    Private _EmailKey As GartaNiaObjectList(Of String)

    ''' <summary>
    ''' Holds the exception from the last failed destination log load. It is only assigned in the
    ''' EmailDestinationLog getter and is never cleared.
    ''' </summary>
    Public ReadOnly Property Exception As Exception
        Get
            Return _Exception
        End Get
    End Property
    Private _Exception As Exception

    ''' <summary>
    ''' Loads only while the cache is Nothing and a provider exists, using a cloned provider that is
    ''' disposed in Finally. Keys are tried in order and the first non-Nothing log wins. For
    ''' example, with keys {"a","b"} where "a" finds nothing, the log for "b" is cached. If no key
    ''' matches, the cache stays Nothing and each later access queries again.
    ''' </summary>
    Private ReadOnly Property EmailDestinationLog As DestinationLog
        Get
            If _EmailDestinationLog Is Nothing AndAlso Engine.Provider IsNot Nothing Then
                Me.AddinModule.StartOperationLog()
                Dim DataProvider As GartaNia.Fundamentals.Model.Provider = Nothing
                Try
                    DataProvider = Engine.Provider.Clone()
                    For Each Key As String In EmailKey
                        _EmailDestinationLog = DestinationLog.LoadByEmailKey(DataProvider, Key)
                        If _EmailDestinationLog IsNot Nothing Then
                            Exit For
                        End If
                    Next
                Catch ex As Exception
                    ' The exception is kept for callers and the cache is reset, so the next access
                    ' retries the whole key list.
                    _Exception = ex
                    _EmailDestinationLog = Nothing

                    Me.AddinModule.WriteOperationLog("Loading email destination log failed with exception: " & ex.ToString)
                Finally
                    If DataProvider IsNot Nothing Then
                        DataProvider.Dispose()
                    End If
                    DataProvider = Nothing
                End Try
                ' Written after both success and failure, closing the StartOperationLog above.
                Me.AddinModule.WriteOperationLog("Loading email destination log")
            End If
            Return _EmailDestinationLog
        End Get
    End Property
    Private _EmailDestinationLog As DestinationLog

    ''' <summary>
    ''' Cached only when GetDestinationFile returns a file; a Nothing result is recomputed on every
    ''' access.
    ''' </summary>
    Private ReadOnly Property ParentFile As GartaNia.Fundamentals.Model.File
        Get
            If _ParentFile Is Nothing Then
                _ParentFile = GetDestinationFile()
            End If
            Return _ParentFile
        End Get
    End Property
    Private _ParentFile As GartaNia.Fundamentals.Model.File

#End Region

#Region "Functions"

    Private Sub LoadLabels()
        Me.Text = Label.GetLabel("@General_EmailInformation")

        CaseNameLabelX.Text = Label.GetLabel("@file_name") & ":"
        ArchivedLabelX.Text = Label.GetLabel("@outlook_archived") & ":"
        ArchivedByLabelX.Text = Label.GetLabel("@General_ArchivedBy") & ":"
        CaseNumberLabelX.Text = Label.GetLabel("@file_number") & ":"

        ' A positive DocumentId means the email is archived as a document. This is the same test
        ' GenerateDnoLink uses to choose a document link, so the link text matches the target.
        If EmailDestinationLog IsNot Nothing AndAlso EmailDestinationLog.DocumentId > 0 Then
            ViewInGartaNiaLinkLabel.Text = Label.GetLabel("@General_ViewInDN")
        Else
            ViewInGartaNiaLinkLabel.Text = Label.GetLabel("@General_ViewInGartaNia")
        End If
        ' The custom button on the case number box copies its text; see
        ' CopyToClipboardButtonX_Click.
        CaseNumberInfoTextBoxX.ButtonCustom.Tooltip = Label.GetLabel("@general_copy2clipboard")
        CaseNumberInfoTextBoxX.ButtonCustom.Visible = True
        NotArchivedLabelX.Text = Label.GetLabel("@General_EmailNotArchived")
        OKButtonX.Text = Label.GetLabel("@general_ok")
        OK2ButtonX.Text = Label.GetLabel("@general_ok")
    End Sub

    ''' <summary>
    ''' Both OK buttons share this handler and simply close the form.
    ''' </summary>
    Private Sub OKButtonX_Click(sender As Object, e As EventArgs) Handles OKButtonX.Click, OK2ButtonX.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Maps the log to a file. A FileFolder record loads the folder and then its FileId, while a
    ''' File record uses RecordId directly. Any other TableId returns Nothing. Load failures are
    ''' written to the operation log and the server log, and a failure of the server logging itself
    ''' is swallowed so the method still returns.
    ''' </summary>
    Private Function GetDestinationFile() As GartaNia.Fundamentals.Model.File
        Me.AddinModule.StartOperationLog()

        ' StartOperationLog has already run here, so an early return leaves it without a matching
        ' WriteOperationLog.
        If Engine.Provider Is Nothing OrElse EmailDestinationLog Is Nothing Then
            Return Nothing
        End If

        Dim DestinationFile As GartaNia.Fundamentals.Model.File = Nothing
        Try
            Select Case EmailDestinationLog.TableId
                Case TableId.FileFolder
                    Dim DestinationFileFolder As GartaNia.Fundamentals.Model.FileFolder = FileFolderCache.LoadFileFolderById(Engine.Provider, EmailDestinationLog.RecordId)
                    If DestinationFileFolder IsNot Nothing Then
                        DestinationFile = FileCache.LoadFileById(Engine.Provider, DestinationFileFolder.FileId)
                    End If
                Case TableId.File
                    DestinationFile = FileCache.LoadFileById(Engine.Provider, EmailDestinationLog.RecordId)
            End Select
        Catch ex As Exception
            Me.AddinModule.WriteOperationLog("Loading destination file failed with exception: " & ex.ToString)
            Try
                GartaNia.Fundamentals.Model.Log.LogException.LogFromOutlook(Engine.Provider, ex.ToString, True)
            Catch
            End Try
        End Try
        Me.AddinModule.WriteOperationLog("Loading destination file")
        Return DestinationFile
    End Function

    ''' <summary>
    ''' Hides the found panel when no log exists. Otherwise it hides the not-found panel and fills
    ''' date, user, file title and number.
    ''' </summary>
    Private Sub UpdateInfoLabel()
        Me.AddinModule.StartOperationLog()
        If EmailDestinationLog Is Nothing Then
            Me.AddinModule.WriteOperationLog("Updating information label -> get destination log (not found)")
            FoundTableLayoutPanel.Visible = False

        Else
            Me.AddinModule.WriteOperationLog("Updating information label -> get destination log (found)")
            Me.AddinModule.StartOperationLog()
            NotFoundTableLayoutPanel.Visible = False
            Dim sDateInfo As String
            With Engine.Provider
                Try
                    ' If formatting fails, the raw LastUsed_LocalTime value is used as text
                    ' instead.
                    sDateInfo = Fundamentals.Functions.DateTime.FormatForStartPage(EmailDestinationLog.LastUsed_LocalTime, .CurrentUser.Language, True, False, False, False, True)
                Catch ex As Exception
                    sDateInfo = EmailDestinationLog.LastUsed_LocalTime
                    Me.AddinModule.WriteOperationLog("Getting DateInfo text failed with exception: " & ex.ToString)
                End Try
                Me.AddinModule.WriteOperationLog("Updating information label -> get date info")

                Me.AddinModule.StartOperationLog()
                ' Lowercasing first lets ToTitleCase, using the current thread culture, capitalise
                ' each word evenly.
                ArchivedInfoLabelX.Text = Threading.Thread.CurrentThread.CurrentCulture.TextInfo.ToTitleCase(sDateInfo.ToLower)
                ArchivedByInfoLabelX.Text = EmailDestinationLog.UserName

                If ParentFile IsNot Nothing Then
                    ' The file's path string becomes the title's tooltip with trailing backslashes
                    ' trimmed; for example "A\B\" shows as "A\B".
                    Dim CaseInfo As String = PathElement.GetPathString(.Self(), ParentFile.Id, NodeType.File, False, False)
                    If Not String.IsNullOrEmpty(CaseInfo) Then
                        Dim ToolTip As New ToolTip()
                        ToolTip.SetToolTip(CaseNameInfoLabelX, CaseInfo.TrimEnd("\"c))
                    End If
                    CaseNameInfoLabelX.Text = ParentFile.Title
                    CaseNumberInfoTextBoxX.Text = ParentFile.Number
                Else
                    ' Without a parent file, daily-mail logs show a generic label and hide the
                    ' number row, while other log types leave name and number blank.
                    If TypeOf EmailDestinationLog Is DestinationLogDailyMail Then
                        ' general info
                        CaseNameInfoLabelX.Text = Label.GetLabel("@general_dailymail")
                        CaseNumberLabelX.Visible = False
                        CaseNumberInfoTextBoxX.Visible = False
                    Else
                        ' no info
                        CaseNameInfoLabelX.Text = ""
                        CaseNumberInfoTextBoxX.Text = ""
                    End If
                End If
            End With

            Me.AddinModule.StartOperationLog()
            ' Forces a repaint so the filled labels show at once.
            Me.Refresh()
            Me.AddinModule.WriteOperationLog("Updating information label -> refresh panel")
        End If
    End Sub

    ''' <summary>
    ''' An empty link, from a missing log or a failed lookup, starts nothing. A failure to launch
    ''' the URI is only written to the operation log.
    ''' </summary>
    Private Sub ViewInGartaNiaButtonX_Click(sender As Object, e As EventArgs) Handles ViewInGartaNiaLinkLabel.LinkClicked
        Me.AddinModule.StartOperationLog()
        Dim dnoLink As String = GenerateDnoLink()

        Me.AddinModule.WriteOperationLog("Updating information label -> get .dno")
        If Not String.IsNullOrEmpty(dnoLink) Then
            Try
                ' Starting a gartania: URI depends on the shell handler registered for that scheme.
                Process.Start(dnoLink)
            Catch ex As Exception
                Me.AddinModule.WriteOperationLog("Generating .dno link failed with exception: " & ex.ToString)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' A positive DocumentId takes precedence over TableId; TableIds other than File and FileFolder
    ''' give an empty string. If a lookup returns Nothing, reading its Number or Id raises, and the
    ''' Catch returns the empty link.
    ''' </summary>
    Private Function GenerateDnoLink() As String
        If Engine.Provider Is Nothing OrElse EmailDestinationLog Is Nothing Then
            Return String.Empty
        End If

        Me.AddinModule.StartOperationLog()
        Dim gartaniaAbsoluteLink As String = String.Empty
        Try
            If EmailDestinationLog.DocumentId > 0 Then
                Dim DestinationDocument As GartaNia.Fundamentals.Model.Document = GetDestinationDocument()

                Me.AddinModule.StartOperationLog()
                ' For example, document number 123 gives "gartania:/LocateDocumentNumber=123".
                gartaniaAbsoluteLink = String.Format("gartania:/LocateDocumentNumber={0}", DestinationDocument.Number)
                Me.AddinModule.WriteOperationLog("Create link to dno")
            Else
                Select Case EmailDestinationLog.TableId
                    Case TableId.File
                        Dim DestinationFile As GartaNia.Fundamentals.Model.File = GetDestinationFile()

                        Me.AddinModule.StartOperationLog()
                        ' For example, a file numbered 2020-15 gives
                        ' "gartania:/LocateCaseNumber=2020-15".
                        gartaniaAbsoluteLink = String.Format("gartania:/LocateCaseNumber={0}", DestinationFile.Number)
                        Me.AddinModule.WriteOperationLog("Create link to dno")
                    Case TableId.FileFolder
                        Dim DestinationFileFolder As GartaNia.Fundamentals.Model.FileFolder = GetDestinationFileFolder()

                        Me.AddinModule.StartOperationLog()
                        ' Folders are located by their Id rather than by a number.
                        gartaniaAbsoluteLink = String.Format("gartania:/LocateFolderId={0}", DestinationFileFolder.Id)
                        Me.AddinModule.WriteOperationLog("Create link to dno")
                End Select
            End If
        Catch ex As Exception
            Me.AddinModule.WriteOperationLog("Generating .dno link failed with exception: " & ex.ToString)
            Try
                GartaNia.Fundamentals.Model.Log.LogException.LogFromOutlook(Engine.Provider, ex.ToString, True)
            Catch
            End Try
        End Try

        Return gartaniaAbsoluteLink
    End Function

    ''' <summary>
    ''' Loads the folder named by RecordId without checking TableId, so callers must only use it for
    ''' FileFolder logs.
    ''' </summary>
    Private Function GetDestinationFileFolder() As GartaNia.Fundamentals.Model.FileFolder
        Me.AddinModule.StartOperationLog()

        If Engine.Provider Is Nothing OrElse EmailDestinationLog Is Nothing Then
            Return Nothing
        End If

        Dim DestinationFileFolder As GartaNia.Fundamentals.Model.FileFolder = Nothing
        Try
            DestinationFileFolder = FileFolderCache.LoadFileFolderById(Engine.Provider, EmailDestinationLog.RecordId)
        Catch ex As Exception
            Me.AddinModule.WriteOperationLog("Loading destination file folder failed with exception: " & ex.ToString)
            Try
                GartaNia.Fundamentals.Model.Log.LogException.LogFromOutlook(Engine.Provider, ex.ToString, True)
            Catch
            End Try
        End Try
        Me.AddinModule.WriteOperationLog("Loading destination file folder")
        Return DestinationFileFolder
    End Function

    Private Function GetDestinationDocument() As GartaNia.Fundamentals.Model.Document
        Me.AddinModule.StartOperationLog()

        ' A DocumentId of zero or less means the email was not archived as a document.
        If Engine.Provider Is Nothing OrElse EmailDestinationLog Is Nothing OrElse EmailDestinationLog.DocumentId <= 0 Then
            Return Nothing
        End If

        Dim Document As GartaNia.Fundamentals.Model.Document = Nothing
        Try
            Document = DocumentCache.LoadDocumentById(Engine.Provider, EmailDestinationLog.DocumentId)
        Catch ex As Exception
            Me.AddinModule.WriteOperationLog("Loading destination document failed with exception: " & ex.ToString)
            Try
                GartaNia.Fundamentals.Model.Log.LogException.LogFromOutlook(Engine.Provider, ex.ToString, True)
            Catch
            End Try
        End Try
        Me.AddinModule.WriteOperationLog("Loading destination document")
        Return Document
    End Function

    ''' <summary>
    ''' The empty check matters because Clipboard.SetText throws for an empty string. This happens
    ''' for daily-mail or unresolved destinations, where the box is blank.
    ''' </summary>
    Private Sub CopyToClipboardButtonX_Click(sender As Object, e As EventArgs) Handles CaseNumberInfoTextBoxX.ButtonCustomClick
        If Not String.IsNullOrEmpty(CaseNumberInfoTextBoxX.Text) Then
            My.Computer.Clipboard.SetText(CaseNumberInfoTextBoxX.Text)
        End If
    End Sub

#End Region

End Class
