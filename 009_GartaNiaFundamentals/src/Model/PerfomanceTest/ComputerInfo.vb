' Holds one computer's inventory snapshot: OS and hardware strings, memory, disks, logged-user
' statistics and a history of statistics-gathering sessions, together with a bit-flag set of roles
' the machine plays. The object is moved as XML through XmlSerializer, and members marked
' XmlIgnore are left out of that XML, so the roles travel only as the integer ComputerRoleInt.
' Shared helpers work on the same shared state: they read HistoryGetStatistics to find dates,
' decide whether a refresh is due, check obsolescence, and back-fill Created. Other helpers merge
' disk lists between an old and a new snapshot, append a bounded trail to AdditionalInfo, map
' configuration service types to roles and check that required fields are filled.
Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO
Imports System.Text

Namespace Model.PerfomanceTest
<Serializable(), XmlRoot("ComputerInfo")>
Public Class ComputerInfo
    Implements ICloneable

    ''' <summary>
    ''' Each member is a distinct power of two, so roles combine with Or and are tested with And.
    ''' For example, a client that also hosts dtSearch holds 1 Or 8 = 9.
    ''' </summary>
    <Flags()>
    Public Enum ComputerRoleEnum As Long
        Undefined = 0
        GartaNiaClient = 1
        DocumentStore = 2
        SQLServer = 4
        dtSearch = 8
        Notification = 16
        TextExtraction = 32
        WFEmailService = 64
        DocumentImporter = 128
        AdSync = 256
        ImageTextExtraction = 512
        VideoConvertor = 1024
        ThumbnailPreview = 2048
        TIFFCreation = 4096
        PermisisonChangeTracker = 8192
        CVRImporter = 16384
        WFEventManager = 32768
        AutomaticDiscardingService = 65536
        PropertyMonitorService = 131072
        MailRoomImportService = 262144
        DNWENotification = 524288
        MobileAlertsService = 1048576
        SigningService = 2097152
        WebHookService = 4194304
        EmailDispatcherService = 8388608
        CVRService = 16777216
        ngDPService = 33554432
        EntraIdSynchronizationService = 67108864
    End Enum

    Public Property VersionOfGetStatistics As String = String.Empty
    Public Property ComputerName As String = String.Empty
    Public Property WindowsDirectory As String = String.Empty
    Public Property OperatingSystem As String = String.Empty
    Public Property Version As String = String.Empty
    Public Property OSVersionReleaseId As String = String.Empty
    Public Property Manufacturer As String = String.Empty
    Public Property IPAddress As String = String.Empty

    <XmlIgnore()>
    Public ReadOnly Property OperatingSystemAndOSVersionReleaseId As String
        Get
            Dim retVal As String = OperatingSystem
            If Not String.IsNullOrEmpty(OSVersionReleaseId) Then
                retVal = retVal & " version " & OSVersionReleaseId
            End If
            Return retVal
        End Get
    End Property

    Public Property OSArchitecture As String = String.Empty

    ''' <summary>
    ''' Backing store for the roles. Outside this class it changes only through the ComputerRoleInt
    ''' setter or ComputerRoleAddNewRole, because the ComputerRole setter is private.
    ''' </summary>
    Private _ComputerRole As ComputerRoleEnum = ComputerRoleEnum.Undefined

    <XmlIgnore()>
    Public Property ComputerRole As ComputerRoleEnum
        Get
            Return _ComputerRole
        End Get
        Private Set(value As ComputerRoleEnum)
            _ComputerRole = value
        End Set
    End Property

    ''' <summary>
    ''' This integer form is the only way the roles reach the XML, because ComputerRole itself is
    ''' XmlIgnore. Deserialization therefore runs this setter, and the roles are rebuilt from it.
    ''' </summary>
    Public Property ComputerRoleInt As Integer
        Get
            Return ComputerRole
        End Get
        Set(value As Integer)
            ' The setter keeps only bits that match a defined flag. For example, 3 becomes
            ' GartaNiaClient Or DocumentStore, and any set bit that no member covers is dropped.
            ' Because the loop builds the value fresh, this setter replaces the existing roles
            ' rather than adding to them.
            Dim enumValues As ComputerRoleEnum() = DirectCast(System.Enum.GetValues(GetType(ComputerRoleEnum)), ComputerRoleEnum())
            Dim newComputerRoleValue As ComputerRoleEnum = ComputerRoleEnum.Undefined
            For Each enumValue In enumValues
                If enumValue <> 0 AndAlso (value And enumValue) <> 0 Then
                    newComputerRoleValue = newComputerRoleValue Or enumValue
                End If
            Next
            ComputerRole = newComputerRoleValue
        End Set
    End Property

    ''' <summary>
    ''' Unlike the ComputerRoleInt setter, this keeps the roles already present and Ors in the new
    ''' ones. Adding a role that is already set changes nothing.
    ''' </summary>
    Public Sub ComputerRoleAddNewRole(ByVal newComputerRole As ComputerRoleEnum)
        _ComputerRole = _ComputerRole Or newComputerRole
    End Sub

    <XmlIgnore()>
    Friend ReadOnly Property ComputerRoleContaineService As Boolean
        Get
            ' GartaNiaClient is bit 1, so this is True whenever any role other than the client is
            ' set. For example, 1 gives False while 2 and 3 give True.
            Return (ComputerRoleInt > 1)
        End Get
    End Property

    ''' <summary>
    ''' Builds an HTML-style list of role names separated by "&lt;BR&gt;", for example 5 gives
    ''' "GartaNiaClient&lt;BR&gt;SQLServer". It returns an empty string when no role is set.
    ''' </summary>
    <XmlIgnore()>
    Public ReadOnly Property ComputerRoleStr As String
        Get
            If ComputerRole = 0 Then
                Return String.Empty
            End If

            Dim listOfExistsEnumValue As New List(Of ComputerRoleEnum)

            ' Enum.GetValues returns the members sorted by value, so names appear in ascending bit
            ' order. Undefined is skipped because it has no bits.
            For Each enumValue As ComputerRoleEnum In DirectCast(System.Enum.GetValues(GetType(ComputerRoleEnum)), ComputerRoleEnum())
                If enumValue <> 0 AndAlso (ComputerRole And enumValue) <> 0 Then
                    If Not listOfExistsEnumValue.Contains(enumValue) Then
                        listOfExistsEnumValue.Add(enumValue)
                    End If
                End If
            Next

            Dim retVal As String = String.Empty
            If listOfExistsEnumValue.Count > 0 Then
                Dim roleBuilder As New StringBuilder

                For Each existsEnumValue In listOfExistsEnumValue
                    roleBuilder.Append(existsEnumValue.ToString & "<BR>")
                Next

                ' Trims the separator left after the last name, so the string never ends with
                ' "<BR>".
                If Not String.IsNullOrEmpty(roleBuilder.ToString) AndAlso
                        roleBuilder.ToString().EndsWith("<BR>") Then
                    roleBuilder.Length -= "<BR>".Length
                End If

                retVal = roleBuilder.ToString()
            End If

            Return retVal
        End Get
    End Property

    ''' <summary>
    ''' This field and CountLatestExceptionsStr are XmlIgnore, so they are lost in an XML round
    ''' trip. After deserialization they return to -1 and an empty string.
    ''' </summary>
    <XmlIgnore()> Public Property InstallationId As Integer = -1

    <XmlIgnore()> Public Property CountLatestExceptionsStr As String = String.Empty

    ''' <summary>
    ''' Returns DateTime.MinValue when there is no history. Callers such as IsObsolete treat that as
    ''' an unusable date.
    ''' </summary>
    <XmlIgnore()>
    Public ReadOnly Property LastGetStatisticsDate As DateTime
        Get
            Dim retVal As DateTime = DateTime.MinValue

            Dim lastSeance = GetLastSeanceOfGetStatistics
            If lastSeance IsNot Nothing Then
                retVal = lastSeance.DateGetStatistics
            End If

            Return retVal
        End Get
    End Property

    <XmlIgnore()>
    Public ReadOnly Property LastGetStatisticsSourceServiceType As Configuration.ConfigurationEnum
        Get
            ' Returns 0 when there is no history, so callers cannot tell "no session" apart from a
            ' session whose type is 0.
            Dim retVal As Configuration.ConfigurationEnum = 0

            Dim lastSeance = GetLastSeanceOfGetStatistics
            If lastSeance IsNot Nothing Then
                retVal = lastSeance.SourceServiceType
            End If

            Return retVal
        End Get
    End Property

    <XmlIgnore()>
    Public ReadOnly Property LastGetStatisticsSourceServiceTypeName As String
        Get
            Dim retVal As String = String.Empty

            Dim lastSeance = GetLastSeanceOfGetStatistics
            If lastSeance IsNot Nothing Then
                retVal = lastSeance.SourceServiceType.ToString
            End If

            Return retVal
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing when the history is absent or empty. Otherwise it returns the session with
    ''' the latest DateGetStatistics.
    ''' </summary>
    Public ReadOnly Property GetLastSeanceOfGetStatistics() As SeanceOfGetStatistics
        Get
            If HistoryGetStatistics Is Nothing OrElse HistoryGetStatistics.Count = 0 Then
                Return Nothing
            End If
            ' Aggregate keeps the later of each pair. On equal dates the strict > picks hgs2, so
            ' among ties the one later in the list wins.
            Dim lastGetStatistics = HistoryGetStatistics.Aggregate(
                Function(hgs1 As SeanceOfGetStatistics, hgs2 As SeanceOfGetStatistics) If(hgs1.DateGetStatistics > hgs2.DateGetStatistics, hgs1, hgs2))
            Return lastGetStatistics
        End Get
    End Property

    Public Property OfficeVersion As String = String.Empty
    Public Property TotalMemory As ULong = 0

    <XmlIgnore()>
    Public ReadOnly Property TotalMemoryString As String
        Get
            Return Functions.String.FileSizeToString(TotalMemory)
        End Get
    End Property

    Public Property Created As DateTime = DateTime.MinValue

    ''' <summary>
    ''' XmlArray and XmlArrayItem give element names such as
    ''' &lt;DisksInfo&gt;&lt;Disk&gt;…&lt;/Disk&gt;&lt;/DisksInfo&gt;. Renaming them changes the XML
    ''' format that FromXmlString can read back.
    ''' </summary>
    <XmlArray("DisksInfo")>
    <XmlArrayItem(ElementName:="Disk", NestingLevel:=0)>
    Public Property DisksInfo As List(Of DiskInfo) = New List(Of DiskInfo)

    <XmlArray("LoggedUsersStatistics")>
    <XmlArrayItem(ElementName:="LoggedUsers", NestingLevel:=0)>
    Public Property LoggedUsersStatistics As List(Of LoggedUsers) = New List(Of LoggedUsers)

    <XmlArray("HistoryGetStatistics")>
    <XmlArrayItem(ElementName:="SeanceOfGetStatistics", NestingLevel:=0)>
    Public Property HistoryGetStatistics As List(Of SeanceOfGetStatistics) = New List(Of SeanceOfGetStatistics)

    Public Property AdditionalInfo As String = String.Empty

    ''' <summary>
    ''' Serializes through ToXmlString, then reparses the text into an XmlDocument to hand back the
    ''' ComputerInfo root element. It returns Nothing if serialization produced nothing or the text
    ''' does not load.
    ''' </summary>
    Public Function ToXml() As XmlElement
        Dim retValue As XmlElement
        Dim xmlString = ToXmlString()
        If String.IsNullOrEmpty(xmlString) Then Return Nothing

        Dim xdoc As New XmlDocument
        Try
            xdoc.LoadXml(xmlString)
        Catch ex As Exception
            Return Nothing
        End Try

        If xdoc Is Nothing Then
            retValue = Nothing
        Else
            retValue = xdoc.SelectSingleNode("//ComputerInfo")
        End If

        Return retValue
    End Function

    ''' <summary>
    ''' Any serializer exception is swallowed and turns into an empty string. ToXml relies on that
    ''' empty string as its failure signal.
    ''' </summary>
    Public Function ToXmlString() As String
        Dim retVal As String
        Dim sb = New StringBuilder()
        Dim writer As StringWriter = New StringWriter(sb)
        Try
            Dim serializer As XmlSerializer = New XmlSerializer(GetType(ComputerInfo))
            serializer.Serialize(writer, Me)
        Catch ex As Exception
            Return String.Empty
        End Try

        retVal = sb.ToString()
        Return retVal
    End Function

    ''' <summary>
    ''' Returns Nothing for null or empty input without touching errorMsg. On a parse failure it
    ''' appends the full exception text to errorMsg, which the caller must have set beforehand, and
    ''' returns Nothing.
    ''' </summary>
    Public Shared Function FromXmlString(computerString As String, ByRef errorMsg As String) As ComputerInfo
        If String.IsNullOrEmpty(computerString) Then Return Nothing

        Dim retVal As ComputerInfo = Nothing
        Try
            Dim deserializer As XmlSerializer = New XmlSerializer(GetType(ComputerInfo))
            Dim textReader As StringReader = New StringReader(computerString)
            retVal = CType(deserializer.Deserialize(textReader), ComputerInfo)
        Catch ex As Exception
            errorMsg &= ex.ToString()
            Return Nothing
        End Try

        Return retVal
    End Function

    ''' <summary>
    ''' Returns the newest DateGetStatistics among sessions whose source type is in the list. It
    ''' returns DateTime.MinValue when nothing matches or any input is empty.
    ''' </summary>
    Public Shared Function GetLastSeanceGetStatisticsBySourceServiceType(computerInfo As ComputerInfo, listSourceServiceType As List(Of Configuration.ConfigurationEnum)) As DateTime
        Dim retVal As DateTime = DateTime.MinValue

        If listSourceServiceType Is Nothing OrElse listSourceServiceType.Count = 0 OrElse
                computerInfo Is Nothing OrElse computerInfo.HistoryGetStatistics Is Nothing OrElse
                computerInfo.HistoryGetStatistics.Count = 0 Then
            Return retVal
        End If

        For Each seanceOfGetStatistic In computerInfo.HistoryGetStatistics
            ' Sessions of type Undefinited never count, even if the caller put that value in the
            ' list.
            If seanceOfGetStatistic.SourceServiceType = Configuration.ConfigurationEnum.Undefinited Then Continue For
            If Not listSourceServiceType.Contains(seanceOfGetStatistic.SourceServiceType) Then Continue For
            ' Keeping only strictly newer dates makes this a running maximum. The list order does
            ' not matter.
            If seanceOfGetStatistic.DateGetStatistics <= retVal Then Continue For
            retVal = seanceOfGetStatistic.DateGetStatistics
        Next

        Return retVal
    End Function

    ''' <summary>
    ''' A refresh is due when the object is missing, when it lacks the required role, or when no
    ''' matching session is newer than one day.
    ''' </summary>
    Public Shared Function NeedRefreshComputerInfo(computerInfo As ComputerInfo,
                                                   listSourceServiceType As List(Of Configuration.ConfigurationEnum),
                                                   serviceComputerRoleEnum As ComputerRoleEnum) As Boolean
        If computerInfo Is Nothing Then Return True

        ' A role of 0 (Undefined) skips the role check. With a non-zero role, every bit of it must
        ' already be present, as tested by ExistsComputerRole.
        If serviceComputerRoleEnum <> 0 AndAlso Not computerInfo.ExistsComputerRole(serviceComputerRoleEnum) Then
            Return True
        End If

        Dim lastSeanceGetStatistics As DateTime = GetLastSeanceGetStatisticsBySourceServiceType(computerInfo, listSourceServiceType)

        ' UTC and universal time used because if the local time of computer will changed then the calculations will stoped
        Dim delta As TimeSpan = DateTime.Now.ToUniversalTime.Subtract(lastSeanceGetStatistics)
        ' 86400 seconds is 24 hours. When no matching session exists, lastSeanceGetStatistics is
        ' DateTime.MinValue, the delta is huge, and a refresh is always requested.
        If delta.TotalSeconds > 86400 Then
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Appends one record per call and returns False, changing nothing, for a null object or a
    ''' service type value that the enum does not define.
    ''' </summary>
    Public Shared Function AddAdditionalInfo(computerInfo As ComputerInfo, serviceType As Configuration.ConfigurationEnum) As Boolean
        If computerInfo Is Nothing Then Return False
        If Not System.Enum.IsDefined(GetType(Configuration.ConfigurationEnum), serviceType) Then Return False

        ' Record layout is "|^|" followed by local time as yyMMddHHmm, then the numeric service
        ' type, the statistics version and the IP address, each preceded by "|#|".
        Dim additionalInfo As String = "|^|" & DateTime.Now.ToString("yyMMddHHmm") & "|#|" & CInt(serviceType).ToString() & "|#|" & Common.VERSION_OF_GETSTATISTICS.ToString() & "|#|" & computerInfo.IPAddress
        computerInfo.AdditionalInfo &= additionalInfo

        ' Keeps only the newest 500 characters, so the oldest records fall off the front. For
        ' example, a 530-character string drops its first 30 characters, and the remaining first
        ' record may be cut partway through.
        If computerInfo.AdditionalInfo.Length > 500 Then
            computerInfo.AdditionalInfo = computerInfo.AdditionalInfo.Substring(computerInfo.AdditionalInfo.Length - 500)
        End If

        Return True
    End Function


    ''' <summary>
    ''' Values that the enum does not define return Undefined quietly. Defined values without a case
    ''' below raise a debug exception first. DocumentStore and SQLServer have no source value here,
    ''' so this method never returns them.
    ''' </summary>
    Public Shared Function ConvertConfigurationEnumToComputerRoleEnum(configurationEnum As Configuration.ConfigurationEnum, provider As Provider) As ComputerRoleEnum
        If Not System.Enum.IsDefined(GetType(Configuration.ConfigurationEnum), configurationEnum) Then Return ComputerRoleEnum.Undefined

        Select Case configurationEnum
            Case Configuration.ConfigurationEnum.DesktopClient
                Return ComputerRoleEnum.GartaNiaClient
            Case Configuration.ConfigurationEnum.dtSearch
                Return ComputerRoleEnum.dtSearch
            Case Configuration.ConfigurationEnum.Notification
                Return ComputerRoleEnum.Notification
            Case Configuration.ConfigurationEnum.TextExtraction
                Return ComputerRoleEnum.TextExtraction
            Case Configuration.ConfigurationEnum.DocumentImporter
                Return ComputerRoleEnum.DocumentImporter
            Case Configuration.ConfigurationEnum.AdSync
                Return ComputerRoleEnum.AdSync
            Case Configuration.ConfigurationEnum.ImageTextExtraction
                Return ComputerRoleEnum.ImageTextExtraction
            Case Configuration.ConfigurationEnum.VideoConvertSource
                Return ComputerRoleEnum.VideoConvertor
            Case Configuration.ConfigurationEnum.ThumbnailPreview
                Return ComputerRoleEnum.ThumbnailPreview
            Case Configuration.ConfigurationEnum.TiffCreation
                Return ComputerRoleEnum.TIFFCreation
            Case Configuration.ConfigurationEnum.WFEmailService
                Return ComputerRoleEnum.WFEmailService
            Case Configuration.ConfigurationEnum.PermissionChangeTracker
                Return ComputerRoleEnum.PermisisonChangeTracker
            Case Configuration.ConfigurationEnum.CVRImporter
                Return ComputerRoleEnum.CVRImporter
            Case Configuration.ConfigurationEnum.WFEventManager
                Return ComputerRoleEnum.WFEventManager
            Case Configuration.ConfigurationEnum.AutomaticDiscardingService
                Return ComputerRoleEnum.AutomaticDiscardingService
            Case Configuration.ConfigurationEnum.EmailDispatcherService
                Return ComputerRoleEnum.EmailDispatcherService
            Case Configuration.ConfigurationEnum.PropertyMonitorService
                Return ComputerRoleEnum.PropertyMonitorService
            Case Configuration.ConfigurationEnum.MailRoomImportService
                Return ComputerRoleEnum.MailRoomImportService
            Case Configuration.ConfigurationEnum.DNWENotification
                Return ComputerRoleEnum.DNWENotification
            Case Configuration.ConfigurationEnum.MobileAlertsService
                Return ComputerRoleEnum.MobileAlertsService
            Case Configuration.ConfigurationEnum.SigningService
                Return ComputerRoleEnum.SigningService
            Case Configuration.ConfigurationEnum.WebHookService
                Return ComputerRoleEnum.WebHookService
            Case Configuration.ConfigurationEnum.CVRService
                Return ComputerRoleEnum.CVRService
            Case Configuration.ConfigurationEnum.ngDPService
                Return ComputerRoleEnum.ngDPService
            Case Configuration.ConfigurationEnum.EntraIdSynchronizationService
                Return ComputerRoleEnum.EntraIdSynchronizationService
        End Select

        ' Reached only for a defined configuration value that has no case above. When a member is
        ' added to ConfigurationEnum, a case must be added here, or the call falls to this point
        ' and returns Undefined.
        Log.LogException.ThrowDebugExceptionFromClient(provider, $"QBX says not implemented case for {configurationEnum} inConvertConfigurationEnumToComputerRoleEnum", True)

        Return ComputerRoleEnum.Undefined
    End Function


    ''' <summary>
    ''' Makes existedComputerInfo's disk list match the new snapshot. Disks the new snapshot no
    ''' longer has are removed, matching disks are merged in place, and new disks are added only if
    ''' they pass DiskInfo.Validate.
    ''' </summary>
    Public Shared Sub DiskInfoMergeFromTwoObjects(ByRef existedComputerInfo As ComputerInfo, newComputerInfo As ComputerInfo, provider As Provider)
        If existedComputerInfo Is Nothing Then
            Log.LogException.ThrowDebugExceptionFromClient(provider, "Debug exception: Wrong argument existedComputerInfo", False)
            Return
        End If

        ' A new snapshot with no disks leaves the existing list untouched rather than emptying it.
        If newComputerInfo Is Nothing OrElse
            newComputerInfo.DisksInfo Is Nothing OrElse
            newComputerInfo.DisksInfo.Count = 0 Then
            Return
        End If

        If existedComputerInfo.DisksInfo IsNot Nothing AndAlso
                existedComputerInfo.DisksInfo.Count > 0 Then
            ' Walks backward so that RemoveAt does not shift the items still to be visited.
            For index As Integer = existedComputerInfo.DisksInfo.Count - 1 To 0 Step -1
                Dim existedDiskInfo As DiskInfo = existedComputerInfo.DisksInfo.Item(index)
                ' Matching is by disk name through FindDiskInfoByDiskName, so a disk whose name
                ' fails CorrectDiskName never matches and is removed.
                If ComputerInfo.FindDiskInfoByDiskName(newComputerInfo, existedDiskInfo.DiskName) Is Nothing Then
                    existedComputerInfo.DisksInfo.RemoveAt(index)
                End If
            Next

            For Each newDiskInfo In newComputerInfo.DisksInfo
                Dim existFounded = ComputerInfo.FindDiskInfoByDiskName(existedComputerInfo, newDiskInfo.DiskName)
                If existFounded IsNot Nothing Then
                    ' A disk present on both sides keeps the existing DiskInfo instance and takes
                    ' data from the new one through MergeInfoFromTwoObjects.
                    DiskInfo.MergeInfoFromTwoObjects(existFounded, newDiskInfo)
                ElseIf DiskInfo.Validate(newDiskInfo) Then
                    existedComputerInfo.DisksInfo.Add(newDiskInfo)
                End If
            Next
        Else
            ' no existed disk info
            For Each newDiskInfo In newComputerInfo.DisksInfo
                ' With no existing disks there is nothing to merge, so each new disk is added only
                ' if it is valid.
                If Not DiskInfo.Validate(newDiskInfo) Then Continue For
                existedComputerInfo.DisksInfo.Add(newDiskInfo)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns Nothing for a missing object, an empty list, or a blank name, or a name that
    ''' CorrectDiskName rejects. Otherwise it returns the first stored disk whose upper-cased name
    ''' compares equal to diskName.
    ''' </summary>
    Public Shared Function FindDiskInfoByDiskName(compInfo As ComputerInfo, diskName As String) As DiskInfo
        If compInfo Is Nothing OrElse compInfo.DisksInfo Is Nothing OrElse compInfo.DisksInfo.Count = 0 Then
            Return Nothing
        End If

        If String.IsNullOrWhiteSpace(diskName) Then
            Return Nothing
        End If

        If Not DiskInfo.CorrectDiskName(diskName) Then
            Return Nothing
        End If

        For Each currentDiskInfo In compInfo.DisksInfo
            If String.IsNullOrEmpty(currentDiskInfo.DiskName) Then Continue For
            Dim diskNameOfDiskInfo As String = currentDiskInfo.DiskName
            If Not DiskInfo.CorrectDiskName(diskNameOfDiskInfo) Then Continue For

            ' Only the stored name is upper-cased, so the match depends on diskName already being
            ' in upper case. For example, a stored "c:" matches "C:" but not "c:".
            If diskNameOfDiskInfo.ToUpper.CompareTo(diskName) = 0 Then
                Return currentDiskInfo
            End If
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' MemberwiseClone copies references. The clone therefore shares the same DisksInfo,
    ''' LoggedUsersStatistics and HistoryGetStatistics lists, so changing a list through one object
    ''' shows in the other.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Return Me.MemberwiseClone()
    End Function

    ''' <summary>
    ''' When Created is not a valid database date, this writes a replacement into compInfo.Created
    ''' and returns it. The replacement is the earliest session date, or the current local time when
    ''' there is no history.
    ''' </summary>
    Public Shared Function CreatedFixDate(ByRef compInfo As ComputerInfo) As DateTime
        If compInfo Is Nothing Then Return DateTime.MinValue
        If GartaNia.Fundamentals.General.IsCorrectDBDate(compInfo.Created) Then Return compInfo.Created

        If compInfo.HistoryGetStatistics Is Nothing OrElse
            compInfo.HistoryGetStatistics.Count = 0 Then
            compInfo.Created = DateTime.Now

        Else
            ' The strict < keeps the session with the smallest DateGetStatistics, that is, the
            ' earliest. On equal dates it keeps hgs2.
            Dim lastGetStatistics = compInfo.HistoryGetStatistics.Aggregate(
                Function(hgs1 As SeanceOfGetStatistics, hgs2 As SeanceOfGetStatistics) If(hgs1.DateGetStatistics < hgs2.DateGetStatistics, hgs1, hgs2))
            If lastGetStatistics IsNot Nothing Then
                compInfo.Created = lastGetStatistics.DateGetStatistics
            Else
                compInfo.Created = DateTime.Now
            End If
        End If

        Return compInfo.Created
    End Function

    ''' <summary>
    ''' Obsolete if either Created or the latest statistics date is a valid database date and
    ''' Common.IsObsoleteDate accepts it. Created is tested first, and the second check runs only
    ''' when the first did not flag it. A null object is never obsolete.
    ''' </summary>
    Public Shared Function IsObsolete(compInfo As ComputerInfo) As Boolean
        If compInfo Is Nothing Then Return False

        Dim isClearObsolete As Boolean = False

        If GartaNia.Fundamentals.General.IsCorrectDBDate(compInfo.Created) Then
            isClearObsolete = Common.IsObsoleteDate(compInfo.Created)
        End If

        If Not isClearObsolete Then
            Dim computerInfoDate As DateTime = compInfo.LastGetStatisticsDate
            If GartaNia.Fundamentals.General.IsCorrectDBDate(computerInfoDate) Then
                isClearObsolete = Common.IsObsoleteDate(computerInfoDate)
            End If
        End If

        Return isClearObsolete
    End Function

    ''' <summary>
    ''' True only when every bit of searchComputerRole is set. For example, with roles 3, a search
    ''' for 3 gives True while a search for 5 gives False, and 0 always gives False.
    ''' </summary>
    Public Function ExistsComputerRole(searchComputerRole As ComputerRoleEnum) As Boolean
        If searchComputerRole = 0 Then Return False

        If (ComputerRole And searchComputerRole) = searchComputerRole Then
            Return True
        End If

        Return False
    End Function
    ''' <summary>
    ''' Lists the scalar fields and each disk's ToDebugString output. Roles, logged users and
    ''' history are not included.
    ''' </summary>
    Public Function ToDebugString() As String
        Dim debugBuilder As New StringBuilder

        debugBuilder.AppendLine(String.Format("    Fundamentals version: {0}", VersionOfGetStatistics))
        debugBuilder.AppendLine(String.Format("    Computer Name: {0}", ComputerName))
        debugBuilder.AppendLine(String.Format("    Windows Directory: {0}", WindowsDirectory))
        debugBuilder.AppendLine(String.Format("    OperatingSystem: {0}", OperatingSystem))
        debugBuilder.AppendLine(String.Format("    Version: {0}", Version))
        debugBuilder.AppendLine(String.Format("    OSVersionReleaseId: {0}", OSVersionReleaseId))
        debugBuilder.AppendLine(String.Format("    OSArchitecture: {0}", OSArchitecture))
        debugBuilder.AppendLine(String.Format("    Manufacturer: {0}", Manufacturer))
        debugBuilder.AppendLine(String.Format("    IPAddress: {0}", IPAddress))
        debugBuilder.AppendLine(String.Format("    OfficeVersion: {0}", OfficeVersion))
        debugBuilder.AppendLine(String.Format("    TotalMemory: {0}", TotalMemory))
        debugBuilder.AppendLine(String.Format("    Created: {0}", Created))

        If DisksInfo IsNot Nothing AndAlso DisksInfo.Count > 0 Then
            For Each currentDiskInfo In DisksInfo
                debugBuilder.AppendLine(currentDiskInfo.ToDebugString)
            Next
        End If

        Return debugBuilder.ToString
    End Function

    Public Shared Sub DebugValidating(provider As Provider, computerInfo As ComputerInfo, sourceServiceType As Configuration.ConfigurationEnum)
    End Sub

    ''' <summary>
    ''' A null object or an empty VersionOfGetStatistics stops at once. Past those, every failing
    ''' check adds its own line to errorMsg, so one call reports all missing fields and returns
    ''' False if any failed.
    ''' </summary>
    Public Shared Function DebugValidate(computerInfo As ComputerInfo, sourceServiceType As GartaNia.Fundamentals.Model.Configuration.ConfigurationEnum, ByRef errorMsg As String) As Boolean
        If computerInfo Is Nothing Then
            errorMsg &= vbCrLf & "Empty computerInfo"
            Return False
        End If

        If String.IsNullOrEmpty(computerInfo.VersionOfGetStatistics) Then
            errorMsg &= vbCrLf & "Empty VersionOfGetStatistics"
            Return False
        End If

        Dim retVal As Boolean = True
        ' Fields marked as service-only (WindowsDirectory, OperatingSystem, Manufacturer,
        ' OSArchitecture, DisksInfo) are required only when the source type is in
        ' EnvironmentStatisticsHelper.ListSourceTypeForService.
        Dim isServiceComputerInfo As Boolean = EnvironmentStatisticsHelper.ListSourceTypeForService.Contains(sourceServiceType)

        If String.IsNullOrEmpty(computerInfo.ComputerName) Then
            errorMsg &= vbCrLf & "Empty ComputerName"
            retVal = False
        End If

        If isServiceComputerInfo AndAlso
            String.IsNullOrEmpty(computerInfo.WindowsDirectory) Then
            errorMsg &= vbCrLf & "Empty WindowsDirectory"
            retVal = False
        End If

        If isServiceComputerInfo AndAlso
                String.IsNullOrEmpty(computerInfo.OperatingSystem) Then
            errorMsg &= vbCrLf & "Empty OperatingSystem"
            retVal = False
        End If

        If String.IsNullOrEmpty(computerInfo.Version) Then
            errorMsg &= vbCrLf & "Empty Version"
            retVal = False
        End If

        If String.IsNullOrEmpty(computerInfo.OSVersionReleaseId) Then
            errorMsg &= vbCrLf & "Empty OSVersionReleaseId"
            retVal = False
        End If

        If isServiceComputerInfo AndAlso
                String.IsNullOrEmpty(computerInfo.Manufacturer) Then
            errorMsg &= vbCrLf & "Empty Manufacturer"
            retVal = False
        End If

        If isServiceComputerInfo AndAlso
                String.IsNullOrEmpty(computerInfo.OSArchitecture) Then
            errorMsg &= vbCrLf & "Empty OSArchitecture"
            retVal = False
        End If

        If String.IsNullOrEmpty(computerInfo.IPAddress) Then
            errorMsg &= vbCrLf & "Empty IPAddress"
            retVal = False
        End If

        ' OfficeVersion is required only for the desktop client source. Every other source skips
        ' this check.
        Select Case sourceServiceType
            Case Configuration.ConfigurationEnum.DesktopClient
                If String.IsNullOrEmpty(computerInfo.OfficeVersion) Then
                    errorMsg &= vbCrLf & "Empty OfficeVersion"
                    retVal = False
                End If
            Case Else
                ' do nothing
        End Select

        If computerInfo.TotalMemory = 0 Then
            errorMsg &= vbCrLf & "Wrong TotalMemory"
            retVal = False
        End If

        If isServiceComputerInfo Then
            If computerInfo.DisksInfo Is Nothing OrElse computerInfo.DisksInfo.Count = 0 Then
                errorMsg &= vbCrLf & "Empty DisksInfo"
                retVal = False
            End If
        End If

        ' Created must already be a valid database date here. Calling CreatedFixDate first fills
        ' it from history or the current time, so this check passes.
        If Not GartaNia.Fundamentals.General.IsCorrectDBDate(computerInfo.Created) Then
            errorMsg &= vbCrLf & "Wrong property Created"
            retVal = False
        End If

        Return retVal
    End Function

End Class
End Namespace
