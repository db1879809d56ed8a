' Small types of the client's start, main window and services, written from their callers in
' this part: only the members they use.

Namespace UserInterface.General
    ''' <summary>A window that shows the server errors of the web service while it is open.</summary>
    Public Interface IOnErrorOccurForm
        Sub OnServerExceptionOccured(sender As Object, e As Fundamentals.Model.Providers.WebService.Provider.ServerExceptionOccuredEventArgs)
    End Interface
End Namespace

Namespace UserInterface.Forms
    ''' <summary>A mail (or other file) dropped on the main window: what the drop processing read from it.</summary>
    Public Class EmailData
        Public Property Subject As String
        Public Property From As String
        Public Property [To] As String
        Public Property FilePath As String
        Public Property FileType As String
        Public Property FileSize As Long
    End Class

    Partial Public Class GartaNiaExplorer
        ''' <summary>
        ''' Guards the enabled-state handling of the ribbon: which level of the handler is running,
        ''' so that the handler does not run itself again from the changes it makes.
        ''' </summary>
        Public Enum SemaforeEnabledChanged
            Unknown = 0
            FirstLevel
            HightLevel
            SetParentByChildren
        End Enum

        ''' <summary>
        ''' The task explorer, made (under the task list tree, in the document area) when it does
        ''' not exist yet; refreshTaskExplorerManager holds back its refreshes while alive.
        ''' </summary>
        Public Function CreateTaskExplorerIfNotExists(refreshTaskExplorerManager As UserInterface.General.ExecutingManager) As Task.TaskExplorer
            If TaskList Is Nothing Then
                CheckCreateTaskListTree()
                TaskList = New Task.TaskExplorer(Me.TaskListTree)
                HideExplorerInDocumentArea(TaskList)
                TaskList.Dock = DockStyle.Fill
                AddExplorerToDocumentArea(TaskList)
            End If
            TaskList.SetRefreshExplorerManager(refreshTaskExplorerManager)
            Return TaskList
        End Function

        ''' <summary>The notification explorer, made when it does not exist yet.</summary>
        Public Function CreateNotificationExplorerIfNotExists(refreshNotificationExplorerManager As UserInterface.General.ExecutingManager) As Task.NotificationExplorer
            CreateNotificationExplorerIfNotExists()
            Return NotificationExplorer
        End Function

        ''' <summary>The window state (as a number) the main window had before it was minimized.</summary>
        Public Property PreviousState As Integer

        ''' <summary>Brings the main window back to the front (from the taskbar or the tray).</summary>
        Public Sub RestoreForm()
            If Not Visible Then Show()
            If WindowState = FormWindowState.Minimized Then WindowState = FormWindowState.Normal
            Activate()
        End Sub
    End Class

    ''' <summary>What the template explorer searches for: the text and where it looks.</summary>
    Public Class TemplateSearchArguments
        Public Property SearchText As String
        Public Property SearchInTitle As Boolean = True
        Public Property SearchInDescription As Boolean
    End Class
End Namespace

Namespace ActionParameters
    ''' <summary>Where a locate was started from: the explorer (its type and identifier) that asked for it.</summary>
    Public Class LocateParameters
        Public Property SourceExplorerExplorerType As UserInterface.BaseClasses.ExplorerBase.ExplorerTypeEnum
        Public Property SourceExplorerIdentifier As String
    End Class
End Namespace

Namespace ClientObjects.AutomaticFileCreation
    ''' <summary>
    ''' The arguments of an automatic file creation started from the command line:
    ''' /config=NAME (the configuration) and /account=ACCOUNT (the contact the file is for).
    ''' </summary>
    Public Class CommandLineArgs
        Public Const KEY_CONFIG As String = "/config="
        Public Const KEY_ACCOUNT As String = "/account="

        Public Property ConfigName As String = String.Empty
        Public Property Account As String = String.Empty

        Public Sub New(commandLines As IEnumerable(Of String))
            If commandLines Is Nothing Then Return
            Dim line As String = String.Join(" ", commandLines)
            ConfigName = ExtractValueByKey(line, KEY_CONFIG)
            Account = ExtractValueByKey(line, KEY_ACCOUNT)
        End Sub

        ''' <summary>Both the configuration name and the account are given.</summary>
        Public Function IsValidArguments() As Boolean
            Return Not String.IsNullOrEmpty(ConfigName.Trim()) AndAlso Not String.IsNullOrEmpty(Account.Trim())
        End Function

        ''' <summary>
        ''' The value that follows key (e.g. "/casenumber=") in the command line: up to the next
        ''' space, or up to the closing quote when the value starts with a quote. Empty when the
        ''' key is not there. The key is matched regardless of case.
        ''' </summary>
        Public Shared Function ExtractValueByKey(commandLine As String, key As String) As String
            If String.IsNullOrEmpty(commandLine) OrElse String.IsNullOrEmpty(key) Then Return String.Empty
            Dim start As Integer = commandLine.IndexOf(key, StringComparison.OrdinalIgnoreCase)
            If start < 0 Then Return String.Empty
            start += key.Length
            If start >= commandLine.Length Then Return String.Empty
            If commandLine(start) = """"c Then
                Dim closing As Integer = commandLine.IndexOf(""""c, start + 1)
                If closing < 0 Then Return commandLine.Substring(start + 1)
                Return commandLine.Substring(start + 1, closing - start - 1)
            End If
            Dim ending As Integer = commandLine.IndexOf(" "c, start)
            If ending < 0 Then Return commandLine.Substring(start)
            Return commandLine.Substring(start, ending - start)
        End Function
    End Class

    ''' <summary>The data a new file is made from, and why it was not made.</summary>
    Public Class NewFileArgs
        ''' <summary>Why the file was not made (flags; Undefined when nothing is to report).</summary>
        <Flags()>
        Public Enum ResultValidation
            Undefined = 0
            ContactWithSpecifiedAccountDoesNotExist = 1
            ContactPickerFieldDoesNotExist = 2
            OnlyContactPickerType = 4
        End Enum

        Public Property FileTypeId As Integer
        Public Property MetaFieldId As Integer
        Public Property FileId As Integer
        Public Property Account As String = String.Empty
    End Class

    ''' <summary>The arguments the create-file action gets and gives back, as XML (ToXML / FromXML).</summary>
    Public Class CreateFileArgs
        Inherits NewFileArgs

        Public Shadows Property ResultValidation As NewFileArgs.ResultValidation = NewFileArgs.ResultValidation.Undefined

        Public Function ToXML() As String
            Dim serializer As New System.Xml.Serialization.XmlSerializer(GetType(CreateFileArgs))
            Using writer As New IO.StringWriter()
                serializer.Serialize(writer, Me)
                Return writer.ToString()
            End Using
        End Function

        ''' <summary>The arguments in xml; Nothing when xml is empty or not such arguments.</summary>
        Public Shared Function FromXML(xml As String) As CreateFileArgs
            If String.IsNullOrEmpty(xml) Then Return Nothing
            Try
                Dim serializer As New System.Xml.Serialization.XmlSerializer(GetType(CreateFileArgs))
                Using reader As New IO.StringReader(xml)
                    Return TryCast(serializer.Deserialize(reader), CreateFileArgs)
                End Using
            Catch ex As InvalidOperationException
                Return Nothing
            End Try
        End Function
    End Class
End Namespace

Namespace UserInterface.Feature
    ''' <summary>
    ''' Shown in the document area in place of a feature the server does not offer: the feature's
    ''' code and the server's message about it.
    ''' </summary>
    Partial Public Class ServerFeatureAd
        Inherits UserControl

        Public ReadOnly Property FeatureCode As Integer

        Public Sub New(featureCode As Integer, message As String)
            Me.FeatureCode = featureCode
            Dim text As New System.Windows.Forms.Label With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter, .Text = message, .AutoSize = False}
            Controls.Add(text)
        End Sub
    End Class
End Namespace

Namespace UserInterface.General
    ''' <summary>
    ''' The debug marker files: a support case turns on an extra trace by putting a file of a given
    ''' name into the client's GartaNia folder; the trace then goes into that file.
    ''' </summary>
    Public Module DebugFiles
        Private Function DebugFilePath(fileName As String) As String
            Return IO.Path.Combine(Fundamentals.Functions.IO.Path.GetGartaniaFolder(), fileName)
        End Function

        ''' <summary>True when the marker file fileName is in the client's GartaNia folder.</summary>
        Public Function Debug_CheckExistsDebugFile(fileName As String) As Boolean
            Try
                Return IO.File.Exists(DebugFilePath(fileName))
            Catch ex As Exception When TypeOf ex Is IO.IOException OrElse TypeOf ex Is UnauthorizedAccessException OrElse TypeOf ex Is ArgumentException
                Return False
            End Try
        End Function

        ''' <summary>Appends text (with the time) to the marker file fileName when it is there.</summary>
        Public Sub Debug_CheckExistsDebugFileAndTrackToIt(text As String, fileName As String)
            If Not Debug_CheckExistsDebugFile(fileName) Then Return
            Try
                IO.File.AppendAllText(DebugFilePath(fileName), String.Format("{0:yyyy-MM-dd HH:mm:ss} {1}{2}", Date.Now, text, Environment.NewLine))
            Catch ex As Exception When TypeOf ex Is IO.IOException OrElse TypeOf ex Is UnauthorizedAccessException
            End Try
        End Sub
    End Module
End Namespace
