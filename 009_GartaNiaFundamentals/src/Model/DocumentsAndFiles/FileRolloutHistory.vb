' Holds the persisted state of one file rollout job and the outcome record of a rollout run, both
' as data objects bound to a Provider. FileRolloutHistory instances come from Create, from
' FromXml, or from the Load functions; Save writes the object back through the same provider store
' and adopts the id it returns. ToXml and FromXml must agree on attribute names and integer enum
' values, because an element written by one is read back by the other. FromXml on
' FileRolloutHistory tolerates five missing attributes and fills defaults for them.
' FileRolloutResult reuses the ResultOfWorkRollOut enum declared inside FileRolloutHistory.
' DebugGetString on both classes turns the fields into a multi-line text.
Imports GartaNia.Fundamentals.Enums

Namespace Model.DocumentsAndFiles

    ''' <summary>
    ''' Record of one rollout job for a single file type: who started it, its status and timestamps,
    ''' the discarding codes, and its progress counters. Every database access goes through
    ''' provider.FileRolloutHistory, and instances always carry the provider they were built with.
    ''' </summary>
    Public Class FileRolloutHistory
        Inherits GartaNiaObject

#Region "Public constant"

        ''' <summary>
        ''' Shared batch size of 200, available to callers as
        ''' FileRolloutHistory.COUNT_EXECUTE_BY_ONE_BATCH.
        ''' </summary>
        Public Const COUNT_EXECUTE_BY_ONE_BATCH As Integer = 200

#End Region

#Region "Public enums"

        ''' <summary>
        ''' All possible statuses for this job during the execution.
        ''' </summary>
        Public Enum RolloutStatus
            ''' <summary>
            ''' Status is stored as a plain integer (ToXml writes CInt(Status) and FromXml casts it
            ''' back), so these numbers must stay fixed. Renumbering would misread XML that was
            ''' written earlier. NotStarted is also the value of a new object, because _Status has
            ''' no initializer.
            ''' </summary>
            NotStarted = 0
            Initiated = 1
            InProgress = 2
            Finished = 3
            Failed = 4
        End Enum

        ''' <summary>
        ''' Result codes carried in FileRolloutResult.ResultOfRollOut and serialized there as
        ''' integers, so the numeric values must not change. None is the default of a new result.
        ''' </summary>
        Public Enum ResultOfWorkRollOut
            None = 0
            SuccessCurrentBatch = 1
            CurrentBathPatrlySuccess = 2
            SuccessCompleted = 3
            NoAnySuccessFileRollOut = 4
            NoFilesByFileType = 5 'and set status of this job to 'finished'
        End Enum

#End Region

#Region "Private fields"

        ''' <summary>
        ''' An id of 0 means the record has not been saved yet. Save replaces it with the positive
        ''' id from the store, and LoadByFileRolloutHistoryId rejects any id of 0 or below.
        ''' </summary>
        Private _FileRolloutHistoryId As Integer = 0
        Private _FileTypeId As Integer = 0
        Private _UserId As Integer
        Private _Status As RolloutStatus
        ''' <summary>
        ''' These Date fields keep the default Date value until they are set. DebugGetString checks
        ''' them with IsDateRealDate and prints "Null" for values it does not accept as real dates.
        ''' </summary>
        Private _Initiated As Date
        Private _Started As Date
        Private _Finished As Date
        ''' <summary>
        ''' The flag and the three discarding code ids travel together. They are serialized side by
        ''' side and carried through load and save unchanged by this class.
        ''' </summary>
        Private _UpdateDiscarding As Boolean = False
        Private _DiscardingCaseCodeId As Integer = 0
        Private _DiscardingSubCaseCodeId As Integer = 0
        Private _DiscardingFolderCodeId As Integer = 0
        ''' <summary>
        ''' Progress marker for the job, paired with the counters below. All of these are written to
        ''' XML, and the counters can be absent in older XML, in which case FromXml sets them to 0.
        ''' </summary>
        Private _LastRollOuttedFileId As Integer = 0
        Private _FilesTotalCount As Integer = 0
        Private _TotalCountExecuted As Integer = 0
        Private _TotalCountIsWaiting As Integer = 0
        ''' <summary>
        ''' When the attribute is absent, FromXml sets
        ''' GartaNia.Fundamentals.General.MIN_DATE_2DIGIT_YEAR here rather than leaving the default
        ''' Date.
        ''' </summary>
        Private _LastReportedDateService As Date
        ''' <summary>
        ''' FromXml has no Else branch for rolloutType, so XML without that attribute leaves this
        ''' initializer value, DefaultRollout, in place.
        ''' </summary>
        Private _RolloutType As RolloutType = RolloutType.DefaultRollout

#End Region

#Region "Constructor"

        ''' <summary>
        ''' The constructor is Friend, so code outside the assembly gets instances only through
        ''' Create, FromXml or the Load functions. The provider is handed to the base object and
        ''' later used by Save through Me.Provider.
        ''' </summary>
        Friend Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

#End Region

#Region "Properties"

        Public Property FileRolloutHistoryId As Integer
            Get
                Return _FileRolloutHistoryId
            End Get
            Set(ByVal value As Integer)
                _FileRolloutHistoryId = value
            End Set
        End Property

        Public Property FileTypeId As Integer
            Get
                Return _FileTypeId
            End Get
            Set(ByVal value As Integer)
                _FileTypeId = value
            End Set
        End Property

        Public Property UserId As Integer
            Get
                Return _UserId
            End Get
            Set(ByVal value As Integer)
                _UserId = value
            End Set
        End Property

        Public Property Status As RolloutStatus
            Get
                Return _Status
            End Get
            Set(ByVal value As RolloutStatus)
                _Status = value
            End Set
        End Property

        Public Property Initiated As Date
            Get
                Return _Initiated
            End Get
            Set(ByVal value As Date)
                _Initiated = value
            End Set
        End Property

        Public Property Started As Date
            Get
                Return _Started
            End Get
            Set(ByVal value As Date)
                _Started = value
            End Set
        End Property

        Public Property Finished As Date
            Get
                Return _Finished
            End Get
            Set(ByVal value As Date)
                _Finished = value
            End Set
        End Property

        Public Property UpdateDiscarding As Boolean
            Get
                Return _UpdateDiscarding
            End Get
            Set(ByVal value As Boolean)
                _UpdateDiscarding = value
            End Set
        End Property

        Public Property DiscardingCaseCodeId As Integer
            Get
                Return _DiscardingCaseCodeId
            End Get
            Set(ByVal value As Integer)
                _DiscardingCaseCodeId = value
            End Set
        End Property

        Public Property DiscardingSubCaseCodeId As Integer
            Get
                Return _DiscardingSubCaseCodeId
            End Get
            Set(ByVal value As Integer)
                _DiscardingSubCaseCodeId = value
            End Set
        End Property

        Public Property DiscardingFolderCodeId As Integer
            Get
                Return _DiscardingFolderCodeId
            End Get
            Set(ByVal value As Integer)
                _DiscardingFolderCodeId = value
            End Set
        End Property

        Public Property LastRollOuttedFileId As Integer
            Get
                Return _LastRollOuttedFileId
            End Get
            Set(ByVal value As Integer)
                _LastRollOuttedFileId = value
            End Set
        End Property

        Public Property FilesTotalCount As Integer
            Get
                Return _FilesTotalCount
            End Get
            Set(ByVal value As Integer)
                _FilesTotalCount = value
            End Set
        End Property

        Public Property TotalCountExecuted As Integer
            Get
                Return _TotalCountExecuted
            End Get
            Set(ByVal value As Integer)
                _TotalCountExecuted = value
            End Set
        End Property

        Public Property TotalCountIsWaiting As Integer
            Get
                Return _TotalCountIsWaiting
            End Get
            Set(ByVal value As Integer)
                _TotalCountIsWaiting = value
            End Set
        End Property

        Public Property LastReportedDateService As Date
            Get
                Return _LastReportedDateService
            End Get
            Set(ByVal value As Date)
                _LastReportedDateService = value
            End Set
        End Property

        Public Property RolloutType As RolloutType
            Get
                Return _RolloutType
            End Get
            Set(ByVal value As RolloutType)
                _RolloutType = value
            End Set
        End Property

#End Region

#Region "Create, Load and Save"

        ''' <summary>
        ''' Rejects a missing provider up front. FromXml does no such check and passes its provider
        ''' straight to the constructor.
        ''' </summary>
        Public Shared Function Create(ByVal provider As Provider) As FileRolloutHistory
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Return New FileRolloutHistory(provider)
        End Function

#End Region

#Region "Methods to convert to and from XML"

        ''' <summary>
        ''' The base ToXml builds the element for this object under parentElement, and this method
        ''' only adds attributes to it. The "Status" attribute is capitalized, unlike the others,
        ''' and FromXml reads exactly that name, so both must change together. Enums are written as
        ''' integers.
        ''' </summary>
        Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)
            SetAttribute(currentElement, "fileRolloutHistoryId", FileRolloutHistoryId)
            SetAttribute(currentElement, "userId", UserId)
            SetAttribute(currentElement, "fileTypeId", FileTypeId)
            SetAttribute(currentElement, "Status", CInt(Status))
            SetAttribute(currentElement, "initiated", Initiated)
            SetAttribute(currentElement, "started", Started)
            SetAttribute(currentElement, "finished", Finished)
            SetAttribute(currentElement, "updateDiscarding", UpdateDiscarding)
            SetAttribute(currentElement, "discardingCaseCodeId", DiscardingCaseCodeId)
            SetAttribute(currentElement, "discardingSubCaseCodeId", DiscardingSubCaseCodeId)
            SetAttribute(currentElement, "discardingFolderCodeId", DiscardingFolderCodeId)
            SetAttribute(currentElement, "lastRollOuttedFileId", LastRollOuttedFileId)
            SetAttribute(currentElement, "filesTotalCount", FilesTotalCount)
            SetAttribute(currentElement, "totalCountExecuted", TotalCountExecuted)
            SetAttribute(currentElement, "totalCountIsWaiting", TotalCountIsWaiting)
            SetAttribute(currentElement, "lastReportedDateService", LastReportedDateService)
            SetAttribute(currentElement, "rolloutType", CInt(RolloutType))
            Return currentElement
        End Function

        ''' <summary>
        ''' The element's tag must equal the class name "FileRolloutHistory", otherwise an
        ''' ArgumentException is raised before any object is built. The first eleven attributes are
        ''' read unconditionally. The last five are read only if present, so XML written before they
        ''' existed still loads.
        ''' </summary>
        Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As FileRolloutHistory
            If currentElement.Name <> GetType(FileRolloutHistory).Name Then
                Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(FileRolloutHistory).Name, currentElement.Name))
            End If

            Dim rolloutHistory As New FileRolloutHistory(provider)

            rolloutHistory.FileRolloutHistoryId = GetInteger(currentElement, "fileRolloutHistoryId")
            rolloutHistory.UserId = GetInteger(currentElement, "userId")
            rolloutHistory.FileTypeId = GetInteger(currentElement, "fileTypeId")
            ' The integer is cast to the enum without a range check, so a number outside 0-4 is
            ' kept as an unnamed RolloutStatus value.
            rolloutHistory.Status = CType(GetInteger(currentElement, "Status"), RolloutStatus)

            rolloutHistory.Initiated = GetDate(currentElement, "initiated")
            rolloutHistory.Started = GetDate(currentElement, "started")
            rolloutHistory.Finished = GetDate(currentElement, "finished")

            rolloutHistory.UpdateDiscarding = GetBoolean(currentElement, "updateDiscarding")

            rolloutHistory.DiscardingCaseCodeId = GetInteger(currentElement, "discardingCaseCodeId")
            rolloutHistory.DiscardingSubCaseCodeId = GetInteger(currentElement, "discardingSubCaseCodeId")
            rolloutHistory.DiscardingFolderCodeId = GetInteger(currentElement, "discardingFolderCodeId")

            rolloutHistory.LastRollOuttedFileId = GetInteger(currentElement, "lastRollOuttedFileId")

            ' Example: an element with no filesTotalCount attribute gives FilesTotalCount = 0
            ' instead of calling GetInteger on a missing attribute. The same pattern follows for
            ' the next two counters.
            If currentElement.Attributes("filesTotalCount") IsNot Nothing Then
                rolloutHistory.FilesTotalCount = GetInteger(currentElement, "filesTotalCount")
            Else
                rolloutHistory.FilesTotalCount = 0
            End If

            If currentElement.Attributes("totalCountExecuted") IsNot Nothing Then
                rolloutHistory.TotalCountExecuted = GetInteger(currentElement, "totalCountExecuted")
            Else
                rolloutHistory.TotalCountExecuted = 0
            End If

            If currentElement.Attributes("totalCountIsWaiting") IsNot Nothing Then
                rolloutHistory.TotalCountIsWaiting = GetInteger(currentElement, "totalCountIsWaiting")
            Else
                rolloutHistory.TotalCountIsWaiting = 0
            End If

            ' The fallback is the library's minimum date constant, so code that compares against
            ' it treats the value as "never reported".
            If currentElement.Attributes("lastReportedDateService") IsNot Nothing Then
                rolloutHistory.LastReportedDateService = GetDate(currentElement, "lastReportedDateService")
            Else
                rolloutHistory.LastReportedDateService = GartaNia.Fundamentals.General.MIN_DATE_2DIGIT_YEAR
            End If

            ' When the attribute is absent, RolloutType keeps DefaultRollout from the field
            ' initializer.
            If currentElement.Attributes("rolloutType") IsNot Nothing Then
                rolloutHistory.RolloutType = CType(GetInteger(currentElement, "rolloutType"), RolloutType)
            End If

            Return rolloutHistory
        End Function

#End Region

#Region "Functions to load an object from the database"

        ''' <summary>
        ''' Each loader validates its input and then delegates the query to
        ''' provider.FileRolloutHistory. Example: an id of 0 throws ArgumentOutOfRangeException
        ''' before the provider is touched.
        ''' </summary>
        Public Shared Function LoadByFileRolloutHistoryId(ByVal provider As Provider, ByVal fileRolloutHistoryId As Integer) As FileRolloutHistory
            CheckProvider(provider, "LoadByFileRolloutHistoryId")
            If fileRolloutHistoryId <= 0 Then
                Throw New ArgumentOutOfRangeException("fileRolloutHistoryId", fileRolloutHistoryId, "The parameter have a value above 0")
            End If
            Return provider.FileRolloutHistory.LoadByFileRolloutHistoryId(fileRolloutHistoryId)
        End Function

        ''' <summary>
        ''' There is no range check on status, so any RolloutStatus value is passed through to the
        ''' store.
        ''' </summary>
        Public Shared Function LoadByStatus(ByVal provider As Provider, ByVal status As RolloutStatus) As GartaNiaObjectList(Of FileRolloutHistory)
            CheckProvider(provider, "LoadByStatus")
            Return provider.FileRolloutHistory.LoadByStatus(status)
        End Function

        ''' <summary>
        ''' fileTypeId must be positive, while rolloutType is forwarded as given. Which records
        ''' count as active is decided by the provider store.
        ''' </summary>
        Public Shared Function LoadActiveByFileTypeId(ByVal provider As Provider, ByVal fileTypeId As Integer, ByVal rolloutType As RolloutType) As GartaNiaObjectList(Of FileRolloutHistory)
            CheckProvider(provider, "LoadActiveByFileTypeId")
            If fileTypeId <= 0 Then
                Throw New ArgumentOutOfRangeException("fileTypeId", fileTypeId, "The parameter have a value above 0")
            End If
            Return provider.FileRolloutHistory.LoadActiveByFileTypeId(fileTypeId, rolloutType)
        End Function

        ''' <summary>
        ''' Uses the same positive fileTypeId precondition as LoadActiveByFileTypeId. The single
        ''' record returned comes from the provider store.
        ''' </summary>
        Public Shared Function LoadLastSuccessByFileTypeId(ByVal provider As Provider, ByVal fileTypeId As Integer, ByVal rolloutType As RolloutType) As FileRolloutHistory
            CheckProvider(provider, "LoadLastSuccessByFileTypeId")
            If fileTypeId <= 0 Then
                Throw New ArgumentOutOfRangeException("fileTypeId", fileTypeId, "The parameter have a value above 0")
            End If
            Return provider.FileRolloutHistory.LoadLastSuccessByFileTypeId(fileTypeId, rolloutType)
        End Function

        ''' <summary>
        ''' Returns whatever the store returns, but copies it into FileRolloutHistoryId only when it
        ''' is positive. Example: for a new record with id 0, a returned 57 makes the id 57, while a
        ''' returned 0 leaves the id at 0 and hands 0 back to the caller.
        ''' </summary>
        Public Function Save() As Integer
            Dim savedId As Integer = Me.Provider.FileRolloutHistory.Save(Me)
            If savedId > 0 Then
                Me.FileRolloutHistoryId = savedId
            End If
            Return savedId
        End Function

#End Region

#Region "Private helper methods"

        ''' <summary>
        ''' Shared guard for the Load functions. The single string becomes the exception's parameter
        ''' name, so the text "provider is empty in" plus the calling method's name appears there.
        ''' </summary>
        Private Shared Sub CheckProvider(ByVal provider As Provider, ByVal nameOfMethod As String)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider is empty in " & nameOfMethod)
            End If
        End Sub

#End Region

#Region "Debug string"

        ''' <summary>
        ''' Builds one "Name: value" line per field for diagnostics. Any exception is caught and
        ''' ignored, so the text built up to that point is still returned.
        ''' </summary>
        Public ReadOnly Property DebugGetString As String
            Get
                Dim debugText As New System.Text.StringBuilder()
                Try
                    debugText.AppendLine(String.Format("FileRolloutHistoryId: {0}", Me.FileRolloutHistoryId.ToString()))
                    debugText.AppendLine(String.Format("FileTypeId: {0}", Me.FileTypeId.ToString()))
                    debugText.AppendLine(String.Format("UserId: {0}", Me.UserId.ToString()))
                    debugText.AppendLine(String.Format("RolloutType: {0} ({1})", Me.RolloutType.ToString(), CInt(Me.RolloutType).ToString()))
                    debugText.AppendLine(String.Format("Status: {0}({1})", Me.Status.ToString(), CInt(Me.Status)))

                    ' Initiated, Started and Finished print only the time of day via
                    ' ToLongTimeString, or "Null" when IsDateRealDate rejects the value.
                    If GartaNia.Fundamentals.General.IsDateRealDate(Me.Initiated) Then
                        debugText.AppendLine(String.Format("Initiated: {0}", Me.Initiated.ToLongTimeString()))
                    Else
                        debugText.AppendLine("Initiated: Null")
                    End If

                    If GartaNia.Fundamentals.General.IsDateRealDate(Me.Started) Then
                        debugText.AppendLine(String.Format("Started: {0}", Me.Started.ToLongTimeString()))
                    Else
                        debugText.AppendLine("Started: Null")
                    End If

                    If GartaNia.Fundamentals.General.IsDateRealDate(Me.Finished) Then
                        debugText.AppendLine(String.Format("Finished: {0}", Me.Finished.ToLongTimeString()))
                    Else
                        debugText.AppendLine("Finished: Null")
                    End If

                    debugText.AppendLine(String.Format("LastRollOuttedFileId: {0}", Me.LastRollOuttedFileId.ToString()))
                    debugText.AppendLine(String.Format("FilesTotalCount: {0}", Me.FilesTotalCount.ToString()))
                    debugText.AppendLine(String.Format("TotalCountExecuted: {0}", Me.TotalCountExecuted.ToString()))
                    debugText.AppendLine(String.Format("TotalCountIsWaiting: {0}", Me.TotalCountIsWaiting.ToString()))
                    ' Unlike the three dates above, this value is always printed with the fixed
                    ' pattern HH:mm dd.MM.yyyy, even when it is the fallback minimum date.
                    debugText.AppendLine(String.Format("LastReportedDateService: {0}", Me.LastReportedDateService.ToString("HH:mm dd.MM.yyyy")))

                    ' Both dates must be real before a duration is shown. And evaluates both
                    ' checks, and the result is in seconds. Example: Started 10:00:00 and Finished
                    ' 10:02:30 give "Duration: 150".
                    If GartaNia.Fundamentals.General.IsDateRealDate(Me.Started) And GartaNia.Fundamentals.General.IsDateRealDate(Me.Finished) Then
                        Dim durationTime As New TimeSpan()
                        durationTime = Me.Finished.Subtract(Me.Started)
                        debugText.AppendLine(String.Format("Duration: {0}", durationTime.TotalSeconds.ToString()))
                    End If
                Catch ex As Exception
                End Try

                Return debugText.ToString
            End Get
        End Property

#End Region

    End Class

    ''' <summary>
    ''' Outcome of a rollout run: the last file handed out, success and failure counts, a
    ''' ResultOfWorkRollOut code, and the job-wide executed and waiting totals. It has the same
    ''' provider-bound construction and XML pattern as FileRolloutHistory, but no database methods.
    ''' </summary>
    Public Class FileRolloutResult
        Inherits GartaNiaObject

#Region "Private fields"

        ''' <summary>
        ''' The two counts and the last file id default to 0. ResultOfRollOut starts as None, so a
        ''' result that was never filled in is distinguishable from any real outcome code.
        ''' </summary>
        Private _LastRollOuttedFileId As Integer
        Private _CountSuccess As Integer
        Private _CountFailed As Integer
        Private _ResultOfRollOut As FileRolloutHistory.ResultOfWorkRollOut = FileRolloutHistory.ResultOfWorkRollOut.None
        Private _TotalCountExecuted As Integer = 0
        Private _TotalCountIsWaiting As Integer = 0

#End Region

#Region "Constructor"

        Friend Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

#End Region

#Region "Public properties"

        Public Property LastRollOuttedFileId As Integer
            Get
                Return _LastRollOuttedFileId
            End Get
            Set(ByVal value As Integer)
                _LastRollOuttedFileId = value
            End Set
        End Property

        Public Property CountSuccess As Integer
            Get
                Return _CountSuccess
            End Get
            Set(ByVal value As Integer)
                _CountSuccess = value
            End Set
        End Property

        Public Property CountFailed As Integer
            Get
                Return _CountFailed
            End Get
            Set(ByVal value As Integer)
                _CountFailed = value
            End Set
        End Property

        Public Property ResultOfRollOut As FileRolloutHistory.ResultOfWorkRollOut
            Get
                Return _ResultOfRollOut
            End Get
            Set(ByVal value As FileRolloutHistory.ResultOfWorkRollOut)
                _ResultOfRollOut = value
            End Set
        End Property

        Public Property TotalCountExecuted As Integer
            Get
                Return _TotalCountExecuted
            End Get
            Set(ByVal value As Integer)
                _TotalCountExecuted = value
            End Set
        End Property

        Public Property TotalCountIsWaiting As Integer
            Get
                Return _TotalCountIsWaiting
            End Get
            Set(ByVal value As Integer)
                _TotalCountIsWaiting = value
            End Set
        End Property

#End Region

#Region "Methods to convert to and from XML"

        ''' <summary>
        ''' The base ToXml creates the element, and the six values are added as attributes. The
        ''' result code is written as its integer so FromXml can cast it back.
        ''' </summary>
        Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)
            SetAttribute(currentElement, "lastRollOuttedFileId", Me.LastRollOuttedFileId)
            SetAttribute(currentElement, "countSuccess", Me.CountSuccess)
            SetAttribute(currentElement, "countFailed", Me.CountFailed)
            SetAttribute(currentElement, "resultOfRollOut", CInt(Me.ResultOfRollOut))
            SetAttribute(currentElement, "totalCountExecuted", Me.TotalCountExecuted)
            SetAttribute(currentElement, "totalCountIsWaiting", Me.TotalCountIsWaiting)
            Return currentElement
        End Function

        ''' <summary>
        ''' The tag must be "FileRolloutResult". Unlike FileRolloutHistory.FromXml, every attribute
        ''' is read without a presence check, so the element must carry all six.
        ''' </summary>
        Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As FileRolloutResult
            If currentElement.Name <> GetType(FileRolloutResult).Name Then
                Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(FileRolloutResult).Name, currentElement.Name))
            End If

            Dim rolloutResult As New FileRolloutResult(provider)
            rolloutResult.LastRollOuttedFileId = GetInteger(currentElement, "lastRollOuttedFileId")
            rolloutResult.CountSuccess = GetInteger(currentElement, "countSuccess")
            rolloutResult.CountFailed = GetInteger(currentElement, "countFailed")
            ' The integer is cast straight to ResultOfWorkRollOut, so the numbering in that enum
            ' defines how stored results are read.
            rolloutResult.ResultOfRollOut = CType(GetInteger(currentElement, "resultOfRollOut"), FileRolloutHistory.ResultOfWorkRollOut)
            rolloutResult.TotalCountExecuted = GetInteger(currentElement, "totalCountExecuted")
            rolloutResult.TotalCountIsWaiting = GetInteger(currentElement, "totalCountIsWaiting")
            Return rolloutResult
        End Function

#End Region

#Region "Debug string"

        ''' <summary>
        ''' Same format as FileRolloutHistory.DebugGetString, one line per field. Exceptions are
        ''' swallowed and the partial text is returned. The result code prints as its name followed
        ''' by its number, for example "ResultOfRollOut: SuccessCompleted(3)".
        ''' </summary>
        Public ReadOnly Property DebugGetString As String
            Get
                Dim debugText As New System.Text.StringBuilder()
                Try
                    debugText.AppendLine(String.Format("LastRollOuttedFileId: {0}", Me.LastRollOuttedFileId.ToString()))
                    debugText.AppendLine(String.Format("CountSuccess: {0}", Me.CountSuccess.ToString()))
                    debugText.AppendLine(String.Format("CountFailed: {0}", Me.CountFailed.ToString()))
                    debugText.AppendLine(String.Format("ResultOfRollOut: {0}({1})", Me.ResultOfRollOut.ToString, CInt(Me.ResultOfRollOut)))
                    debugText.AppendLine(String.Format("TotalCountExecuted: {0}", Me.TotalCountExecuted.ToString()))
                    debugText.AppendLine(String.Format("TotalCountIsWaiting: {0}", Me.TotalCountIsWaiting.ToString()))
                Catch ex As Exception
                End Try

                Return debugText.ToString
            End Get
        End Property

#End Region

    End Class

End Namespace
