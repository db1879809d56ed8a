' Keeps a serializable snapshot of the internal network: per-computer ComputerInfo records, names
' of computers that could not be accessed, SQL Server and disk details, and a rolling text trail
' of updates. EnvironmentRefreshComputerInfo drives updates. Unless the caller is the sync thread,
' it first refreshes the SQL Server block from the live server through
' RefreshCommonEnvironmentInfo, RefreshSQLServerInfo and SetFreeeSpaceForSQLServer. It then either
' merges the incoming computer record into a clone of the stored one or inserts the record,
' stamping both paths through AddAdditionalInfo. The object round-trips through XmlSerializer via
' ToXmlString and the two Load functions, while the server/client splits and the grouped
' TotalInfoItem summary are recomputed on each read and excluded from XML.
' CheckVersionOrCreateNewEnvironmentInfo decides whether a loaded snapshot is kept or replaced by
' an empty one stamped with the current merged version.
Imports GartaNia.Fundamentals.Model.Configuration
Imports GartaNia.Fundamentals.Model.PerfomanceTest.ComputerInfo
Imports GartaNia.Fundamentals.Model.PerfomanceTest.TotalInfo

Namespace Model.PerfomanceTest

    ''' <summary>
    ''' Информация о конфигурации внутренего контура, который используется при работе с GartaNia.
    ''' </summary>
    <Serializable()>
    <Xml.Serialization.XmlRoot(ElementName:="EnvironmentInfo")>
    Public Class EnvironmentInfo

        ''' <summary>
        ''' Версия приложения, при работе которого была получена статистика.
        ''' </summary>
        ''' <remarks></remarks>
        Private _VersionOfGetStatistics As String = String.Empty
        ''' <summary>
        ''' CheckVersionOrCreateNewEnvironmentInfo reads this stamp; an empty value makes it discard
        ''' the whole object and return a fresh one.
        ''' </summary>
        Public Property VersionOfGetStatistics As String
            Get
                Return _VersionOfGetStatistics
            End Get
            Set(value As String)
                _VersionOfGetStatistics = value
            End Set
        End Property

        ''' <summary>
        ''' Список ПК, на которые нет прав доступа.
        ''' </summary>
        ''' <remarks></remarks>
        Private _CurrentDomainNoAccessPCNames As New List(Of String)
        ''' <summary>
        ''' Written as a CurrentDomainNoAccessPCNames element holding one ComputerName child per
        ''' entry. EnvironmentRefreshComputerInfo takes a name out of this list as soon as data for
        ''' that computer arrives.
        ''' </summary>
        <Xml.Serialization.XmlArray("CurrentDomainNoAccessPCNames")>
        <Xml.Serialization.XmlArrayItem(ElementName:="ComputerName", NestingLevel:=0)>
        Public Property CurrentDomainNoAccessPCNames As List(Of String)
            Get
                Return _CurrentDomainNoAccessPCNames
            End Get
            Set(value As List(Of String))
                _CurrentDomainNoAccessPCNames = value
            End Set
        End Property

        ''' <summary>
        ''' Список ПК внутреннего контура, для которых собираем расширенную статистику.
        ''' </summary>
        ''' <remarks></remarks>
        Private _CurrentDomainComputersInfo As New List(Of ComputerInfo)
        ''' <summary>
        ''' The getter hands out the field itself, so callers that add or remove items change this
        ''' snapshot directly. The derived properties and the lookup methods below all read from
        ''' this one list.
        ''' </summary>
        <Xml.Serialization.XmlArray("CurrentDomainComputersInfo")>
        <Xml.Serialization.XmlArrayItem(ElementName:="ComputerInfo", NestingLevel:=0)>
        Public Property CurrentDomainComputersInfo As List(Of ComputerInfo)
            Get
                Return _CurrentDomainComputersInfo
            End Get
            Set(value As List(Of ComputerInfo))
                _CurrentDomainComputersInfo = value
            End Set
        End Property

        ''' <summary>
        ''' Список ПК внутреннего контура, которые относятся к серверу.
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlIgnore()>
        Public ReadOnly Property CurrentDomainServicesComputersInfo As List(Of ComputerInfo)
            Get
                ' A new list is built on every read, so editing the result leaves
                ' CurrentDomainComputersInfo untouched. The Contains test stops the same object
                ' from being added twice if it appears twice in the source list.
                Dim typeComputerInfos As New List(Of ComputerInfo)

                If CurrentDomainComputersInfo IsNot Nothing AndAlso CurrentDomainComputersInfo.Count > 0 Then
                    For Each compInfo In CurrentDomainComputersInfo
                        ' The client list below uses the negation of this same flag, so a record
                        ' lands in exactly one of the two lists.
                        If compInfo.ComputerRoleContaineService And Not typeComputerInfos.Contains(compInfo) Then
                            typeComputerInfos.Add(compInfo)
                        End If
                    Next
                End If

                Return typeComputerInfos
            End Get
        End Property

        ''' <summary>
        ''' Список ПК внутреннего контура, у которых нет рольС сервером.
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlIgnore()>
        Public ReadOnly Property CurrentDomainClientsComputersInfo As List(Of ComputerInfo)
            Get
                ' Built fresh on each read, like the server list, and filled with every record
                ' whose service-role flag is off.
                Dim typeComputerInfos As New List(Of ComputerInfo)

                If CurrentDomainComputersInfo IsNot Nothing AndAlso CurrentDomainComputersInfo.Count > 0 Then
                    For Each compInfo In CurrentDomainComputersInfo
                        If Not compInfo.ComputerRoleContaineService And Not typeComputerInfos.Contains(compInfo) Then
                            typeComputerInfos.Add(compInfo)
                        End If
                    Next
                End If

                Return typeComputerInfos
            End Get
        End Property

        ''' <summary>
        ''' Итоговая информация по состоянию внутреннего контура.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlIgnore()>
        Public ReadOnly Property CurrentDomainTotalInfoList As List(Of TotalInfoItem)
            Get
                ' Builds one TotalInfoItem per distinct Windows version and one per distinct
                ' Office version, with a count of computers for each. It then sorts the items and
                ' marks group boundaries and group sizes. Example: versions "10.0", "10.0", "6.1"
                ' with Office "16", empty, "16" give Windows items 10.0 with count 2 and 6.1 with
                ' count 1, plus Office items 16 with count 2 and "No installed office" with count
                ' 1.
                Dim totalInfoItems As New List(Of TotalInfoItem)

                If CurrentDomainComputersInfo IsNot Nothing AndAlso CurrentDomainComputersInfo.Count > 0 Then
                    For Each compInfo In CurrentDomainComputersInfo
                        ' Computers with an empty Version are left out of the Windows tally, so
                        ' the Windows counts can add up to fewer than the number of computers. The
                        ' Office pass below counts every computer.
                        If Not String.IsNullOrEmpty(compInfo.Version) Then
                            ' The lookup is a linear scan matching both type and exact Version
                            ' string. VersionName comes from the first computer seen with that
                            ' version and is not updated by later ones.
                            Dim existItem As TotalInfoItem = (From ti In totalInfoItems Where ti.TypeOfTotalInfo = TotalInfoItem.TotalInfoType.WindowsVersion And ti.Version = compInfo.Version).ToArray().FirstOrDefault()
                            If existItem IsNot Nothing Then
                                existItem.Count += 1
                            Else
                                existItem = New TotalInfoItem With {
                                    .TypeOfTotalInfo = TotalInfoItem.TotalInfoType.WindowsVersion,
                                    .Version = compInfo.Version,
                                    .VersionName = compInfo.OperatingSystemAndOSVersionReleaseId,
                                    .Count = 1
                                }
                                totalInfoItems.Add(existItem)
                            End If
                        End If
                    Next

                    For Each compInfo In CurrentDomainComputersInfo
                        Dim version As String = String.Empty
                        ' An empty Office version is grouped under a fixed label, so computers
                        ' without Office still get a bucket and are counted.
                        If Not String.IsNullOrEmpty(compInfo.OfficeVersion) Then
                            version = compInfo.OfficeVersion
                        Else
                            version = "No installed office"
                        End If
                        ' Office items share the list with the Windows items, so the type test
                        ' keeps an Office version string from matching a Windows item that happens
                        ' to have the same text.
                        Dim existItem As TotalInfoItem = (From ti In totalInfoItems Where ti.TypeOfTotalInfo = TotalInfoItem.TotalInfoType.OfficeVersion And ti.Version = version).ToArray().FirstOrDefault()
                        If existItem IsNot Nothing Then
                            existItem.Count += 1
                        Else
                            existItem = New TotalInfoItem With {
                                .TypeOfTotalInfo = TotalInfoItem.TotalInfoType.OfficeVersion,
                                .Version = version,
                                .VersionName = String.Empty,
                                .Count = 1
                            }
                            totalInfoItems.Add(existItem)
                        End If
                    Next
                End If

                ' The empty case returns an empty list without sorting or flagging. The grouping
                ' passes below rely on the sort placing items of the same type next to each other.
                If totalInfoItems.Count > 0 Then
                    'Сортируем итоговые данные по двум уровням
                    totalInfoItems.Sort(AddressOf TotalInfoItem.CompareTotalInfoItems)

                    ' Unknown serves as the "no previous type" marker. Items here are only ever
                    ' created as WindowsVersion or OfficeVersion, so the first item in the list is
                    ' always flagged as first in its group.
                    Dim topTypeOfTotalInfo As TotalInfoItem.TotalInfoType = TotalInfoItem.TotalInfoType.Unknown

                    'Вычисляем количество итемов по первому уровню
                    Dim countGroupsTotalInfoItem As New Dictionary(Of TotalInfoItem.TotalInfoType, Integer)
                    For Each ti In totalInfoItems
                        ' An item is flagged first when its type differs from the one before it.
                        ' With sorted input this marks the start of each type run.
                        If ti.TypeOfTotalInfo <> topTypeOfTotalInfo Then
                            ti.IsFirstInGroupTypeOfTotalInfo = True
                        End If
                        topTypeOfTotalInfo = ti.TypeOfTotalInfo

                        ' This counts items per type, not computers. In the example above both
                        ' types get 2, because each has two distinct versions.
                        If countGroupsTotalInfoItem.ContainsKey(topTypeOfTotalInfo) Then
                            countGroupsTotalInfoItem(topTypeOfTotalInfo) += 1
                        Else
                            countGroupsTotalInfoItem.Add(topTypeOfTotalInfo, 1)
                        End If
                    Next

                    topTypeOfTotalInfo = TotalInfoItem.TotalInfoType.Unknown
                    ' A backward pass applies the same change-of-type test to flag the last item
                    ' of each run.
                    For i As Integer = totalInfoItems.Count - 1 To 0 Step -1
                        Dim ti = totalInfoItems(i)
                        If ti.TypeOfTotalInfo <> topTypeOfTotalInfo Then
                            ti.IsLastInGroupTypeOfTotalInfo = True
                        End If
                        topTypeOfTotalInfo = ti.TypeOfTotalInfo
                    Next

                    'Заполняем итемам количество на верхнем уровне
                    For Each ti In totalInfoItems
                        ' The dictionary was filled from this same list, so every item's type is
                        ' present as a key.
                        ti.CountInGroupTypeOfTotalInfo = countGroupsTotalInfoItem(ti.TypeOfTotalInfo)
                    Next
                End If

                Return totalInfoItems
            End Get
        End Property

        ''' <summary>
        ''' Информация о дисках сервера с базами, где находятся БД 1C, GartaNia.
        ''' </summary>
        ''' <remarks></remarks>
        Private _SystemDisks As SystemDisks = Nothing
        ''' <summary>
        ''' A Nothing field is replaced by whatever SystemDisks.GetDefaultItem returns on first
        ''' read. As a result, reading or serializing the property fills in a default.
        ''' </summary>
        Public Property SystemDisks As SystemDisks
            Get
                If _SystemDisks Is Nothing Then _SystemDisks = SystemDisks.GetDefaultItem
                Return _SystemDisks
            End Get
            Set(value As SystemDisks)
                _SystemDisks = value
            End Set
        End Property

        ''' <summary>
        ''' Информация о SQL сервере.
        ''' </summary>
        ''' <remarks></remarks>
        Private _SQLServerInfo As SQLServerInfo = Nothing
        ''' <summary>
        ''' Same lazy default as SystemDisks. Because of it, the Is Nothing test in
        ''' RefreshSQLServerInfo only sees Nothing when GetDefaultItem itself returns Nothing;
        ''' otherwise the field-by-field merge runs.
        ''' </summary>
        Public Property SQLServerInfo As SQLServerInfo
            Get
                If _SQLServerInfo Is Nothing Then _SQLServerInfo = SQLServerInfo.GetDefaultItem
                Return _SQLServerInfo
            End Get
            Set(value As SQLServerInfo)
                _SQLServerInfo = value
            End Set
        End Property

        ''' <summary>
        ''' Дополнительная информация (история обновления объекта).
        ''' </summary>
        ''' <remarks></remarks>
        Private _AdditionalInfo As String = String.Empty
        ''' <summary>
        ''' Append-only trail of update records written by AddAdditionalInfo, which keeps only the
        ''' last 500 characters.
        ''' </summary>
        Public Property AdditionalInfo As String
            Get
                Return _AdditionalInfo
            End Get
            Set(value As String)
                _AdditionalInfo = value
            End Set
        End Property

#Region "Подготовка информации для записи в поле доп. информации"

        ''' <summary>
        '''	Преобразование информации о внутреннем контуре в xml-строку.
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function ToXmlString() As String

            ' Serializes the whole object, including any SQLServerInfo and SystemDisks defaults
            ' created by their getters. If serialization throws, an empty string is returned, so
            ' an empty result means failure.
            Dim result As String = String.Empty

            Dim sb As New System.Text.StringBuilder

            ' A StringWriter reports UTF-16 as its encoding, so the XML declaration in the result
            ' names utf-16 even though the text is handed on as a .NET string.
            Dim writer As New System.IO.StringWriter(sb)

            Try
                Dim xmlSerializator As New Xml.Serialization.XmlSerializer(GetType(EnvironmentInfo))
                xmlSerializator.Serialize(writer, Me)

            Catch ex As Exception
                result = String.Empty
                Return result

            End Try

            result = sb.ToString()

            Return result
        End Function

        ''' <summary>
        ''' Загрузка информации о состоянии внутреннего контура из xml-файла.
        ''' </summary>
        ''' <param name="xmlFilePath"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function LoadEnvironmentInfoFromXMLFile(xmlFilePath As String,
                                                              ByRef errorMsg As String) As EnvironmentInfo

            ' A blank path or a missing file returns Nothing and leaves errorMsg unchanged.
            ' Callers therefore cannot tell "no file" from a read failure by errorMsg alone.
            If String.IsNullOrEmpty(xmlFilePath) OrElse Not IO.File.Exists(xmlFilePath) Then Return Nothing

            Dim fs As IO.FileStream = Nothing
            Try
                Dim objXmlSerializator As New Xml.Serialization.XmlSerializer(GetType(EnvironmentInfo))

                ' FileShare.Read lets other readers open the file at the same time but refuses
                ' writers while it is being deserialized.
                fs = New IO.FileStream(xmlFilePath, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read)

                ' Returning from inside Try still runs Finally, so the stream is closed after
                ' deserialization whether it succeeds or fails.
                Return CType(objXmlSerializator.Deserialize(fs), EnvironmentInfo)

            Catch exFS As Exception
                ' Exception text is appended rather than assigned, so earlier messages in the
                ' caller's variable are kept. A Nothing errorMsg simply becomes the exception
                ' text.
                errorMsg += exFS.ToString()

            Finally
                If fs IsNot Nothing Then
                    fs.Close()
                End If

            End Try

            ' Only reached after an exception has been caught and recorded in errorMsg.
            Return Nothing
        End Function

        ''' <summary>
        ''' Загрузка информации о состоянии внутреннего контура из строки xml-формата.
        ''' </summary>
        ''' <param name="environmentString"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function LoadEnvironmentInfoFromString(environmentString As String,
                                                             ByRef errorMsg As String) As EnvironmentInfo

            ' Follows the same contract as the file loader: Nothing for empty input, and Nothing
            ' plus appended exception text when deserialization fails.
            If String.IsNullOrEmpty(environmentString) Then Return Nothing

            Try
                Dim objXmlSerializator As New Xml.Serialization.XmlSerializer(GetType(EnvironmentInfo))

                Dim sr As New IO.StringReader(environmentString)

                Return CType(objXmlSerializator.Deserialize(sr), EnvironmentInfo)

            Catch ex As Exception
                errorMsg += ex.ToString()

            End Try

            Return Nothing
        End Function

#End Region

#Region "Обновление информации о состоянии внутреннего контура"

        ''' <summary>
        ''' Метод непосредственно обновлят внутренний контур по данным о ПК.
        ''' </summary>
        ''' <param name="provider"></param>
        ''' <param name="environmentInfo"></param>
        ''' <param name="computerInfo"></param>
        ''' <remarks></remarks>
        Public Shared Sub EnvironmentRefreshComputerInfo(
                             provider As Provider,
                             ByRef environmentInfo As EnvironmentInfo,
                             computerInfo As ComputerInfo,
                             sourceServiceType As ConfigurationEnum,
                             gartaNiaWebServerURL As String)

            ' environmentInfo is ByRef because it may be created here and handed back to the
            ' caller. Order matters: the common SQL and web-server refresh runs before the
            ' computer record is merged, so SetFreeeSpaceForSQLServer works from the disk data
            ' already stored rather than data from this call.
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            'Обновляем расширенную информацию по локальному ПК
            'Дополнительно обновляем информацию о состоянии 1С, SQL сервере
            If sourceServiceType <> ConfigurationEnum.TIPC_SyncThread Then
                ' Sync-thread calls skip the SQL and web-server refresh entirely. For other
                ' sources, a new snapshot is created here only when there is a computer record to
                ' store.
                If environmentInfo Is Nothing AndAlso computerInfo IsNot Nothing Then
                    environmentInfo = New EnvironmentInfo()
                End If
                RefreshCommonEnvironmentInfo(provider, environmentInfo, gartaNiaWebServerURL)
            End If

            ' Without a computer record, the call ends after the common refresh and the computer
            ' list is not touched.
            If computerInfo IsNot Nothing Then

                If environmentInfo Is Nothing Then
                    environmentInfo = New EnvironmentInfo()
                End If

                Dim newComputerRole As ComputerInfo.ComputerRoleEnum = ConvertConfigurationEnumToComputerRoleEnum(sourceServiceType, provider)

                ' GetComputerInfoByName treats obsolete records as not found. An obsolete entry
                ' therefore takes the insert branch, where RemoveComputerInfoByName deletes it
                ' before the new record is added.
                Dim existComputerInfo As ComputerInfo = environmentInfo.GetComputerInfoByName(computerInfo.ComputerName)

                ' Data has now arrived for this computer, so it no longer belongs among the
                ' inaccessible names. List.Remove drops only the first match, so a name that is
                ' listed twice keeps one entry.
                If environmentInfo.CurrentDomainNoAccessPCNames.Contains(computerInfo.ComputerName) Then
                    environmentInfo.CurrentDomainNoAccessPCNames.Remove(computerInfo.ComputerName)
                End If

                Dim mergedCI As ComputerInfo = Nothing
                If existComputerInfo IsNot Nothing Then
                    ' The merge is done on a clone, so the stored record is replaced only by
                    ' AssigneComputerInfo at the end. If Clone does not yield a ComputerInfo,
                    ' TryCast gives Nothing and the incoming record is inserted instead.
                    mergedCI = TryCast(existComputerInfo.Clone(), ComputerInfo)
                End If

                If mergedCI IsNot Nothing Then

                    'Объединяем данные по диска
                    ComputerInfo.DiskInfoMergeFromTwoObjects(mergedCI, computerInfo, provider)

                    ' Finds the newest DateScan in the incoming logon statistics. MIN_DATE is the
                    ' "none" value: if no entry is later than it, nothing is appended.
                    Dim logonDate As Date = GartaNia.Fundamentals.General.MIN_DATE
                    If computerInfo.LoggedUsersStatistics IsNot Nothing AndAlso computerInfo.LoggedUsersStatistics.Count > 0 Then
                        logonDate = computerInfo.LoggedUsersStatistics.Max(Function(lu As LoggedUsers) lu.DateScan)
                    End If

                    Dim loggerUsers As LoggedUsers = Nothing
                    If logonDate > GartaNia.Fundamentals.General.MIN_DATE Then
                        ' Only the single newest entry is copied into the stored history; older
                        ' incoming entries are dropped. When several entries share the newest
                        ' date, the first of them is used.
                        loggerUsers = (From lu In computerInfo.LoggedUsersStatistics Where lu.DateScan = logonDate).ToArray().FirstOrDefault()
                    End If

                    If loggerUsers IsNot Nothing Then
                        mergedCI.LoggedUsersStatistics.Add(loggerUsers)
                    End If

                    ' Version stamp, name and Windows directory are overwritten unconditionally.
                    ' The role is added to the existing roles rather than replacing them, so a
                    ' computer reported by several services collects all their roles.
                    mergedCI.VersionOfGetStatistics = Common.MergedVersion.ToString
                    mergedCI.ComputerName = computerInfo.ComputerName
                    mergedCI.WindowsDirectory = computerInfo.WindowsDirectory
                    mergedCI.ComputerRoleAddNewRole(newComputerRole)

                    ' The stored OperatingSystem wins when present and is only filled in when
                    ' blank. Version, by contrast, is overwritten whenever the incoming value is
                    ' non-empty.
                    If String.IsNullOrEmpty(mergedCI.OperatingSystem) AndAlso
                        Not String.IsNullOrEmpty(computerInfo.OperatingSystem) Then
                        mergedCI.OperatingSystem = computerInfo.OperatingSystem
                    End If

                    If Not String.IsNullOrEmpty(computerInfo.Version) Then
                        mergedCI.Version = computerInfo.Version
                    End If

                    'Версия ОС и ReleaseId
                    mergedCI.OSVersionReleaseId = computerInfo.OSVersionReleaseId

                    mergedCI.Manufacturer = computerInfo.Manufacturer

                    mergedCI.IPAddress = computerInfo.IPAddress

                    mergedCI.OSArchitecture = computerInfo.OSArchitecture

                    ' The Office version is only taken from workstation-service reports; other
                    ' sources keep the stored value. Memory is only replaced by a positive
                    ' reading. Exceptions are logged and the merge carries on.
                    Try
                        Select Case sourceServiceType
                            Case ConfigurationEnum.TIPC_WorkstationNT
                                mergedCI.OfficeVersion = computerInfo.OfficeVersion

                            Case Else
                        End Select

                        If computerInfo.TotalMemory > 0 And mergedCI.TotalMemory <> computerInfo.TotalMemory Then
                            mergedCI.TotalMemory = computerInfo.TotalMemory
                        End If

                    Catch ex As Exception
                        Log.LogException.ThrowDebugExceptionFromClient(provider, ex, True)

                    End Try

                    'Добавление доп. информации
                    ComputerInfo.AddAdditionalInfo(mergedCI, sourceServiceType)

                    'Добавление доп. информации
                    AddAdditionalInfo(environmentInfo, mergedCI, sourceServiceType)

                    ' The order is fixed: the computer's own info trail, then the snapshot trail,
                    ' then the history record, then the fix date, and finally the clone replaces
                    ' the stored entry through AssigneComputerInfo.
                    EnvironmentStatisticsHelper.AddHistoryRecordToComputerInfo(provider, mergedCI, sourceServiceType)

                    ComputerInfo.CreatedFixDate(mergedCI)

                    'Обновляем информацию о ПК в старом объекте состояния внутреннего контура
                    'Если ранее в переданном объекте не было информации о ПК, то добавляем ее в объект
                    environmentInfo.AssigneComputerInfo(mergedCI)

                Else
                    ' New records with a blank Version are first passed to
                    ' EnvironmentStatisticsHelper.UpdateComputerInfo.
                    If String.IsNullOrEmpty(computerInfo.Version) Then
                        EnvironmentStatisticsHelper.UpdateComputerInfo(computerInfo)
                    End If

                    ' This branch does not clone. The caller's own computerInfo object is stamped
                    ' here and becomes the entry stored in the list.
                    computerInfo.VersionOfGetStatistics = Common.MergedVersion.ToString

                    computerInfo.ComputerRoleAddNewRole(newComputerRole)

                    'Добавление доп. информации
                    ComputerInfo.AddAdditionalInfo(computerInfo, sourceServiceType)

                    'Добавление доп. информации
                    AddAdditionalInfo(environmentInfo, computerInfo, sourceServiceType)

                    EnvironmentStatisticsHelper.AddHistoryRecordToComputerInfo(provider, computerInfo, sourceServiceType)

                    ComputerInfo.CreatedFixDate(computerInfo)

                    ' Removes every entry with this exact name, including obsolete ones that the
                    ' lookup hid, so the Add below leaves one record for the computer.
                    environmentInfo.RemoveComputerInfoByName(computerInfo.ComputerName)
                    environmentInfo.CurrentDomainComputersInfo.Add(computerInfo)

                End If

            End If
        End Sub

        ''' <summary>
        ''' Обновление информации по SQL Server.
        ''' </summary>
        ''' <param name="provider"></param>
        ''' <param name="environmentInfo"></param>
        ''' <remarks></remarks>
        Private Shared Sub RefreshCommonEnvironmentInfo(provider As Provider, ByRef environmentInfo As EnvironmentInfo, gartaNiaWebServerURL As String)

            ' The SQL refresh runs first so that the web-server URL is written onto the
            ' SQLServerInfo it has just updated.
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            'Обновляем SQLконфигурации
            RefreshSQLServerInfo(provider, environmentInfo)

            'Обновляем GartaNia веб-сервер
            If Not String.IsNullOrEmpty(gartaNiaWebServerURL) Then
                RefreshGartaNiaWSServerInfo(provider, environmentInfo, gartaNiaWebServerURL)
            End If

        End Sub

        ''' <summary>
        ''' Метод обновления информации о состоянии SQL сервера.
        ''' Вся основная информация по SQL серверу обновляется пакетом SQLServerInfo 
        ''' При этом она считывается из конфигурации SQL сервера. В таком же объем обновляем основной класс.
        ''' </summary>
        ''' <param name="provider"></param>
        ''' <param name="environmentInfo"></param>
        ''' <remarks></remarks>
        Private Shared Sub RefreshSQLServerInfo(provider As Provider, ByRef environmentInfo As EnvironmentInfo)

            ' Merge policy: when a stored SQLServerInfo exists, a field is only overwritten by a
            ' non-empty string, a positive or non-zero number, or a date accepted by the helper
            ' checks. A value that could not be read this time therefore does not erase a value
            ' stored earlier. Every exception is caught and logged, so this method never stops
            ' EnvironmentRefreshComputerInfo.
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            Try
                'Обновляем информацию о состоянии SQL сервера
                'Полностью обновляем информацию по текущей конфигурации SQL сервера

                Dim currentServerInfo As SQLServerSystemInfo = SQLServerSystemInfo.GetCurrentServerInfo(provider)
                ' A missing live reading logs a debug message and leaves the stored SQL data
                ' untouched.
                If currentServerInfo Is Nothing Then
                    Log.LogException.ThrowDebugExceptionFromClient(provider, "Debug exception - ZKM says: SQLServerSystemInfo is null", False)
                    Exit Sub
                End If

                Dim currentSQLServerInfo As SQLServerInfo = currentServerInfo.ConvertToSQLServerInfo()
                If currentSQLServerInfo Is Nothing Then
                    Log.LogException.ThrowDebugExceptionFromClient(provider, "Debug exception - ZKM says: CurrentSQLServerInfo is null", False)
                    Exit Sub
                End If

                ' With nothing stored, the live object is taken as a whole. In this branch the
                ' free-space recalculation at the end does not run.
                If environmentInfo.SQLServerInfo Is Nothing Then
                    environmentInfo.SQLServerInfo = currentSQLServerInfo
                Else
                    'Обновляем информацию в объекте, заполненном из xml-файла
                    If Not String.IsNullOrEmpty(currentSQLServerInfo.ServerName) Then
                        environmentInfo.SQLServerInfo.ServerName = currentSQLServerInfo.ServerName
                    End If

                    If Not String.IsNullOrEmpty(currentSQLServerInfo.ServerVersionFullInfo) Then
                        environmentInfo.SQLServerInfo.ServerVersionFullInfo = currentSQLServerInfo.ServerVersionFullInfo
                    End If

                    ' The edition ids use non-zero rather than positive as their "value present"
                    ' test, unlike the size and count fields below.
                    If currentSQLServerInfo.EngineEditionId <> 0 Then
                        environmentInfo.SQLServerInfo.EngineEditionId = currentSQLServerInfo.EngineEditionId
                    End If

                    If currentSQLServerInfo.EditionId <> 0 Then
                        environmentInfo.SQLServerInfo.EditionId = currentSQLServerInfo.EditionId
                    End If

                    If Not String.IsNullOrEmpty(currentSQLServerInfo.EditionName) Then
                        environmentInfo.SQLServerInfo.EditionName = currentSQLServerInfo.EditionName
                    End If

                    ' IsLocalDB can only change from False to True; a live False never clears a
                    ' stored True.
                    If currentSQLServerInfo.IsLocalDB And Not environmentInfo.SQLServerInfo.IsLocalDB Then
                        environmentInfo.SQLServerInfo.IsLocalDB = currentSQLServerInfo.IsLocalDB
                    End If

                    If Not String.IsNullOrEmpty(currentSQLServerInfo.BuildClrVersionName) Then
                        environmentInfo.SQLServerInfo.BuildClrVersionName = currentSQLServerInfo.BuildClrVersionName
                    End If

                    If Not String.IsNullOrEmpty(currentSQLServerInfo.ComputerNamePhysicalNetBIOS) Then
                        environmentInfo.SQLServerInfo.ComputerNamePhysicalNetBIOS = currentSQLServerInfo.ComputerNamePhysicalNetBIOS
                    End If

                    If Not String.IsNullOrEmpty(currentSQLServerInfo.InstanceName) Then
                        environmentInfo.SQLServerInfo.InstanceName = currentSQLServerInfo.InstanceName
                    End If

                    If Not String.IsNullOrEmpty(currentSQLServerInfo.MachineName) Then
                        environmentInfo.SQLServerInfo.MachineName = currentSQLServerInfo.MachineName
                    End If

                    If Not String.IsNullOrEmpty(currentSQLServerInfo.HostName) Then
                        environmentInfo.SQLServerInfo.HostName = currentSQLServerInfo.HostName
                    End If

                    If Not String.IsNullOrEmpty(currentSQLServerInfo.LogDriveName) Then
                        environmentInfo.SQLServerInfo.LogDriveName = currentSQLServerInfo.LogDriveName
                    End If

                    If Not String.IsNullOrEmpty(currentSQLServerInfo.DataDriveName) Then
                        environmentInfo.SQLServerInfo.DataDriveName = currentSQLServerInfo.DataDriveName
                    End If

                    If Not String.IsNullOrEmpty(currentSQLServerInfo.LogPhysicalFileName) Then
                        environmentInfo.SQLServerInfo.LogPhysicalFileName = currentSQLServerInfo.LogPhysicalFileName
                    End If

                    If Not String.IsNullOrEmpty(currentSQLServerInfo.DataPhysicalFileName) Then
                        environmentInfo.SQLServerInfo.DataPhysicalFileName = currentSQLServerInfo.DataPhysicalFileName
                    End If

                    ' Sizes and counts are only replaced by positive values, so a reading of zero
                    ' keeps the previous figure.
                    If currentSQLServerInfo.LogFileSizeInMegabytes > 0 Then
                        environmentInfo.SQLServerInfo.LogFileSizeInMegabytes = currentSQLServerInfo.LogFileSizeInMegabytes
                    End If

                    If currentSQLServerInfo.DataFileSizeInMegabytes > 0 Then
                        environmentInfo.SQLServerInfo.DataFileSizeInMegabytes = currentSQLServerInfo.DataFileSizeInMegabytes
                    End If

                    If currentSQLServerInfo.LogDriveFreeSpaceInMegabytes > 0 Then
                        environmentInfo.SQLServerInfo.LogDriveFreeSpaceInMegabytes = currentSQLServerInfo.LogDriveFreeSpaceInMegabytes
                    End If

                    If currentSQLServerInfo.DataDriveFreeSpaceInMegabytes > 0 Then
                        environmentInfo.SQLServerInfo.DataDriveFreeSpaceInMegabytes = currentSQLServerInfo.DataDriveFreeSpaceInMegabytes
                    End If

                    If currentSQLServerInfo.CountOfDocumentVersions > 0 Then
                        environmentInfo.SQLServerInfo.CountOfDocumentVersions = currentSQLServerInfo.CountOfDocumentVersions
                    End If

                    If currentSQLServerInfo.CountOfContacts > 0 Then
                        environmentInfo.SQLServerInfo.CountOfContacts = currentSQLServerInfo.CountOfContacts
                    End If

                    If currentSQLServerInfo.CountOfMsgDocuments > 0 Then
                        environmentInfo.SQLServerInfo.CountOfMsgDocuments = currentSQLServerInfo.CountOfMsgDocuments
                    End If

                    If currentSQLServerInfo.CountOfUsers > 0 Then
                        environmentInfo.SQLServerInfo.CountOfUsers = currentSQLServerInfo.CountOfUsers
                    End If

                    If Not String.IsNullOrEmpty(currentSQLServerInfo.RecoveryMode) Then
                        environmentInfo.SQLServerInfo.RecoveryMode = currentSQLServerInfo.RecoveryMode
                    End If

                    If currentSQLServerInfo.SizeAllDocuments > 0 Then
                        environmentInfo.SQLServerInfo.SizeAllDocuments = currentSQLServerInfo.SizeAllDocuments
                    End If

                    ' The start date is copied only when General.IsCorrectDBDate accepts it, and
                    ' the date below only when General.IsDateNearExtremDate rejects it.
                    If GartaNia.Fundamentals.General.IsCorrectDBDate(currentSQLServerInfo.SizeAllDocumentsStartDate) Then
                        environmentInfo.SQLServerInfo.SizeAllDocumentsStartDate = currentSQLServerInfo.SizeAllDocumentsStartDate
                    End If

                    If Not GartaNia.Fundamentals.General.IsDateNearExtremDate(currentSQLServerInfo.SizeAllDocumentsDate) Then
                        environmentInfo.SQLServerInfo.SizeAllDocumentsDate = currentSQLServerInfo.SizeAllDocumentsDate
                    End If

                    If currentSQLServerInfo.SizeAllDocumentsConfig <> 0 Then
                        environmentInfo.SQLServerInfo.SizeAllDocumentsConfig = currentSQLServerInfo.SizeAllDocumentsConfig
                    End If

                    If currentSQLServerInfo.DatabaseSize > 0 Then
                        environmentInfo.SQLServerInfo.DatabaseSize = currentSQLServerInfo.DatabaseSize
                    End If

                    If Not String.IsNullOrEmpty(currentSQLServerInfo.Collation) Then
                        environmentInfo.SQLServerInfo.Collation = currentSQLServerInfo.Collation
                    End If

                    If Not String.IsNullOrEmpty(currentSQLServerInfo.SQLServerBuildVersion) Then
                        environmentInfo.SQLServerInfo.SQLServerBuildVersion = currentSQLServerInfo.SQLServerBuildVersion
                    End If

                    'Обновляем информацию о состоянии свободного места на диске, на котором находится SQL сервер
                    SetFreeeSpaceForSQLServer(provider, environmentInfo)
                End If

            Catch ex As Exception
                ' Passing True to the logger here, unlike the False used with the fixed messages
                ' above, is how this catch reports the caught exception.
                Log.LogException.ThrowDebugExceptionFromClient(provider, ex, True)
            End Try

        End Sub

        ''' <summary>
        ''' Обновляет в объекте состояния внутреннего контура информацию о свободном месте для SQL сервера.
        ''' </summary>
        ''' <param name="provider"></param>
        ''' <param name="environmentInfo"></param>
        ''' <remarks></remarks>
        Private Shared Sub SetFreeeSpaceForSQLServer(provider As Provider,
                                                     ByRef environmentInfo As EnvironmentInfo)

            ' Needs a SQL machine name and at least one stored computer record before doing
            ' anything, even though the local-drive path below does not read the record list.
            If environmentInfo Is Nothing OrElse
                environmentInfo.SQLServerInfo Is Nothing OrElse
                String.IsNullOrEmpty(environmentInfo.SQLServerInfo.MachineName) OrElse
                environmentInfo.CurrentDomainComputersInfo Is Nothing OrElse
                environmentInfo.CurrentDomainComputersInfo.Count = 0 Then Exit Sub

            'Если наша машина = текущей, то диски можно обновить напрямую. Иначе используем существующие данные о дисках
            Dim currentMachineName As String = System.Environment.MachineName
            ' When this process runs on the SQL machine, live drive data is read. The method stops
            ' only if both the log drive and the data drive were found; otherwise it falls back to
            ' the stored disk data, which may overwrite a value that was just set.
            If Not String.IsNullOrEmpty(currentMachineName) AndAlso
                currentMachineName = environmentInfo.SQLServerInfo.MachineName AndAlso
                GetDriveFreeSpaceForCurrentMachine(provider, environmentInfo) Then Exit Sub

            ' The lookup is exact and skips obsolete records, so a SQL machine whose record is
            ' obsolete gets no fallback update.
            Dim sqlComputerInfo As ComputerInfo = environmentInfo.GetComputerInfoByName(environmentInfo.SQLServerInfo.MachineName)
            If sqlComputerInfo Is Nothing OrElse
                sqlComputerInfo.DisksInfo Is Nothing OrElse
                sqlComputerInfo.DisksInfo.Count = 0 Then Exit Sub

            If Not String.IsNullOrEmpty(environmentInfo.SQLServerInfo.LogDriveName) Then
                ' The stored drive name is a bare letter, so "D" is searched as "D:". Free space
                ' in bytes becomes megabytes: 5,368,709,120 / 1,048,576 = 5120. CInt rounds to the
                ' nearest whole number, ties to even, so 1.5 MB gives 2.
                Dim foundDisk = ComputerInfo.FindDiskInfoByDiskName(sqlComputerInfo, environmentInfo.SQLServerInfo.LogDriveName + ":")
                ' Zero free space is treated as "unknown" and keeps the previous value.
                If foundDisk IsNot Nothing AndAlso foundDisk.FreeSpace > 0 Then
                    Dim diskSpace As Integer = CInt(foundDisk.FreeSpace / (1024 * 1024))
                    environmentInfo.SQLServerInfo.LogDriveFreeSpaceInMegabytes = diskSpace
                    Debug_LogForSetFreeSpaceDisk("log", diskSpace)
                End If
            End If

            If Not String.IsNullOrEmpty(environmentInfo.SQLServerInfo.DataDriveName) Then
                Dim foundDisk = ComputerInfo.FindDiskInfoByDiskName(sqlComputerInfo, environmentInfo.SQLServerInfo.DataDriveName + ":")
                If foundDisk IsNot Nothing AndAlso foundDisk.FreeSpace > 0 Then
                    Dim diskSpace As Integer = CInt(foundDisk.FreeSpace / (1024 * 1024))
                    environmentInfo.SQLServerInfo.DataDriveFreeSpaceInMegabytes = diskSpace
                    Debug_LogForSetFreeSpaceDisk("data", diskSpace)
                End If
            End If

        End Sub

        ''' <summary>
        ''' Метод обновления информации о состоянии свободного места на текущем ПК.
        ''' </summary>
        ''' <param name="provider"></param>
        ''' <param name="environmentInfo"></param>
        ''' <remarks></remarks>
        Private Shared Function GetDriveFreeSpaceForCurrentMachine(provider As Provider,
                                                                   ByRef environmentInfo As EnvironmentInfo) As Boolean
            ' Repeats the machine check from SetFreeeSpaceForSQLServer so the function can stand
            ' on its own. It returns True only when both the log drive and the data drive were
            ' matched and updated.
            Try
                If environmentInfo Is Nothing OrElse
                    environmentInfo.SQLServerInfo Is Nothing OrElse
                    String.IsNullOrEmpty(environmentInfo.SQLServerInfo.MachineName) Then Return False

                Dim machineName As String = System.Environment.MachineName
                If String.IsNullOrEmpty(machineName) OrElse
                    machineName <> environmentInfo.SQLServerInfo.MachineName Then Return False

                Debug_WriteToOperationLog(String.Format("GetDriveFreeSpaceForCurrentMachine MachineName: {0}", machineName))

                Dim driveInfos() As IO.DriveInfo = IO.DriveInfo.GetDrives()
                ' Returning False here sends SetFreeeSpaceForSQLServer to its stored-disk
                ' fallback.
                If driveInfos Is Nothing OrElse driveInfos.Length = 0 Then Return False

                Dim logDriveInfoWasUpdated As Boolean = False
                Dim dataDriveInfoWasUpdated As Boolean = False
                For Each driveInfo In driveInfos
                    ' Only fixed drives are examined. If the SQL files sit on another drive type,
                    ' the result is False and the fallback is used.
                    If driveInfo.DriveType = IO.DriveType.Fixed AndAlso Not String.IsNullOrEmpty(driveInfo.Name) AndAlso driveInfo.Name.Length >= 1 Then
                        ' The first character of a root such as "C:\" is the letter that is
                        ' compared, ignoring case, with the stored drive names.
                        Dim driveLetter As Char = driveInfo.Name(0)
                        If Char.IsLetter(driveLetter) Then
                            If environmentInfo.SQLServerInfo.LogDriveName.ToLower() = driveLetter.ToString().ToLower() Then
                                ' AvailableFreeSpace is the space usable by the current account,
                                ' which can be less than the drive's total free space when quotas
                                ' apply.
                                Dim diskSpace As Integer = CInt(driveInfo.AvailableFreeSpace / (1024 * 1024))
                                environmentInfo.SQLServerInfo.LogDriveFreeSpaceInMegabytes = diskSpace
                                logDriveInfoWasUpdated = True
                                Debug_LogForSetFreeSpaceDisk("log (from GetDriveFreeSpaceForCurrentMachine)", diskSpace)
                            End If
                            ' Not an ElseIf: when log and data share one letter, a single drive
                            ' sets both values and both flags.
                            If environmentInfo.SQLServerInfo.DataDriveName.ToLower() = driveLetter.ToString().ToLower() Then
                                Dim diskSpace As Integer = CInt(driveInfo.AvailableFreeSpace / (1024 * 1024))
                                environmentInfo.SQLServerInfo.DataDriveFreeSpaceInMegabytes = diskSpace
                                dataDriveInfoWasUpdated = True
                                Debug_LogForSetFreeSpaceDisk("data (from GetDriveFreeSpaceForCurrentMachine)", diskSpace)
                            End If
                        End If
                    End If
                Next

                ' A partial match is only logged. The caller still treats it as failure and falls
                ' back.
                If Not (logDriveInfoWasUpdated And dataDriveInfoWasUpdated) Then
                    Debug_WriteToOperationLog(String.Format("Wrong result in method GetDriveFreeSpaceForCurrentMachine: WasUpdatedLogDriveInfo - {0}, WasUpdatedDataDriveInfo - {1}",
                                                            logDriveInfoWasUpdated, dataDriveInfoWasUpdated))
                End If

                Return (logDriveInfoWasUpdated And dataDriveInfoWasUpdated)

            Catch ex As Exception
                ' Any exception yields False, so the caller's fallback still runs.
                Log.LogException.ThrowDebugExceptionFromClient(provider, ex, True)

                Debug_WriteToOperationLog("GetDriveFreeSpaceForCurrentMachine:" & vbCrLf & ex.ToString())
            End Try

            Return False
        End Function

        ''' <summary>
        ''' Обновляет запись в файле состояния внутреннего контура о веб-сервере GartaNia.
        ''' </summary>
        ''' <param name="provider"></param>
        ''' <param name="environmentInfo"></param>
        ''' <remarks></remarks>
        Private Shared Function RefreshGartaNiaWSServerInfo(provider As Provider,
                                                            ByRef environmentInfo As EnvironmentInfo,
                                                            gartaNiaWebServerURL As String) As Boolean
            Try
                ' Writes the URL onto SQLServerInfo, which is where it is serialized. The caller
                ' does not use the Boolean result.
                If String.IsNullOrEmpty(gartaNiaWebServerURL) Then Return False

                'Обновляем информацию по текущему ПК на объекте SQLServerInfo
                If environmentInfo Is Nothing OrElse
                    environmentInfo.SQLServerInfo Is Nothing Then
                    Return False
                End If

                environmentInfo.SQLServerInfo.GartaNiaWebServerURL = gartaNiaWebServerURL

            Catch ex As Exception
                Log.LogException.ThrowDebugExceptionFromClient(provider, ex, True)

                Debug_WriteToOperationLog("GetGartaNiaServerURL:" & vbCrLf & ex.ToString())
            End Try

            Return False
        End Function

#End Region

#Region "Работа с полем информации о ПК"

        ''' <summary>
        ''' Получаем информацию о локальном ПК по его имени.
        ''' </summary>
        ''' <param name="computerName"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetComputerInfoByName(computerName As String) As ComputerInfo

            ' computerName must not be Nothing, because Trim is called before any check. The match
            ' below is exact and case-sensitive against the stored names, which are not trimmed.
            computerName = computerName.Trim()

            If String.IsNullOrEmpty(computerName.Trim()) Then Return Nothing

            If CurrentDomainComputersInfo Is Nothing OrElse CurrentDomainComputersInfo.Count = 0 Then Return Nothing

            Dim foundInfo As ComputerInfo = (From ci In CurrentDomainComputersInfo
                                             Where ci.ComputerName = computerName).ToArray().FirstOrDefault()
            ' A record found but judged obsolete by ComputerInfo.IsObsolete is reported as not
            ' found.
            If foundInfo IsNot Nothing AndAlso ComputerInfo.IsObsolete(foundInfo) Then foundInfo = Nothing

            Return foundInfo
        End Function

        ''' <summary>
        ''' Удалаем информацию о ПК из окружения
        ''' </summary>
        ''' <param name="computerName"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function RemoveComputerInfoByName(computerName As String) As Boolean
            ' Returns True when at least one entry was removed. All matching entries go, and
            ' entries that are Nothing or have no name are skipped.
            If String.IsNullOrEmpty(computerName) Then Return False

            computerName = computerName.Trim()

            If CurrentDomainComputersInfo Is Nothing OrElse CurrentDomainComputersInfo.Count = 0 Then Return False

            ' Case-sensitive comparison, unlike AssigneComputerInfo, so "PC1" and "pc1" are
            ' treated as different computers here.
            Return CurrentDomainComputersInfo.RemoveAll(Function(ci As ComputerInfo)
                                                     Return ci IsNot Nothing AndAlso
                                                         Not String.IsNullOrEmpty(ci.ComputerName) AndAlso
                                                         ci.ComputerName = computerName
                                                 End Function) > 0

        End Function

        ''' <summary>
        ''' Удаляет из объекта состояния внутреннего контура объекты ПК, которые содержат устаревшую информацию. 
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub RemoveObsoleteCompInfos()

            If CurrentDomainComputersInfo Is Nothing OrElse CurrentDomainComputersInfo.Count = 0 Then Exit Sub

            ' Walks backwards so removing an item does not shift the indexes still to be visited.
            For i As Integer = CurrentDomainComputersInfo.Count - 1 To 0 Step -1

                Dim compInfo As ComputerInfo = CurrentDomainComputersInfo(i)
                If IsObsolete(compInfo) Then

                    CurrentDomainComputersInfo.Remove(compInfo)

                End If
            Next

        End Sub

        ''' <summary>
        ''' Присвоение локального ПК в текущем окружении
        ''' </summary>
        ''' <param name="computerInfo"></param>
        ''' <remarks></remarks>
        Private Sub AssigneComputerInfo(computerInfo As ComputerInfo)
            ' Replaces the matching entry in place, keeping its position in the list, or appends
            ' the record when there is no match. The name comparison ignores case.
            If computerInfo Is Nothing OrElse
                String.IsNullOrEmpty(computerInfo.ComputerName) Then Exit Sub

            If CurrentDomainComputersInfo Is Nothing Then CurrentDomainComputersInfo = New List(Of ComputerInfo)

            If CurrentDomainComputersInfo.Count > 0 Then
                ' Searching from the end means that, with duplicates, the last matching entry is
                ' replaced and earlier ones remain.
                For i As Integer = CurrentDomainComputersInfo.Count - 1 To 0 Step -1
                    If CurrentDomainComputersInfo(i).ComputerName.ToLower() = computerInfo.ComputerName.ToLower() Then
                        CurrentDomainComputersInfo(i) = computerInfo
                        Exit Sub
                    End If
                Next
            End If

            CurrentDomainComputersInfo.Add(computerInfo)
        End Sub

#Region "Дополнительная информация о состоянии внутреннего контура"

        ''' <summary>
        ''' Добавление дополнительной информации.
        ''' Сбор дополнительной информации. Добавляется текущая дата, тип сервиса, с которого запущено обновление окружения,
        ''' версия ПО, с которого запущено обновление.
        ''' </summary>
        ''' <param name="environmentInfo"></param>
        ''' <param name="computerInfo"></param>
        ''' <param name="serviceType"></param>
        ''' <remarks></remarks>
        Private Shared Function AddAdditionalInfo(environmentInfo As EnvironmentInfo,
                                                  computerInfo As ComputerInfo,
                                                  serviceType As ConfigurationEnum) As Boolean
            ' Returns False and records nothing when either object is missing or the service type
            ' is not a defined ConfigurationEnum value.
            If environmentInfo Is Nothing Or computerInfo Is Nothing Then Return False

            If Not [Enum].IsDefined(GetType(ConfigurationEnum), serviceType) Then Return False

            ' Each record is "|^|", a ten-digit year-month-day-hour-minute local time, then the
            ' numeric service type, the statistics version and the IP address, separated by "|#|".
            Dim infoRecord As String = "|^|" &
                                        DateTime.Now.ToString("yyMMddHHmm") & "|#|" &
                                        CInt(serviceType).ToString() & "|#|" &
                                        Common.VERSION_OF_GETSTATISTICS.ToString() & "|#|" &
                                        computerInfo.IPAddress
            With environmentInfo
                .AdditionalInfo += infoRecord

                ' Keeps the newest 500 characters. With 480 characters stored and a 40-character
                ' record added, the total is 520 and Substring(20) removes the oldest 20, which
                ' can cut a record in half; the "|^|" marker lets a reader find the first whole
                ' one.
                If environmentInfo.AdditionalInfo.Length > 500 Then
                    environmentInfo.AdditionalInfo = environmentInfo.AdditionalInfo.Substring(environmentInfo.AdditionalInfo.Length - 500)
                End If
                Return True
            End With
        End Function

#End Region

        ''' <summary>
        ''' Возвращает список объектов состояния ПК по заданной роли ПК.
        ''' </summary>
        ''' <param name="searchComputerRole"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetListComputerInfoByComputerRole(searchComputerRole As ComputerInfo.ComputerRoleEnum) As List(Of ComputerInfo)

            ' Zero means no role, and it returns Nothing, as does an empty store. Callers must
            ' check for Nothing rather than for an empty list, although a role that matches
            ' nothing does return an empty list.
            If searchComputerRole = 0 Then Return Nothing

            If CurrentDomainComputersInfo Is Nothing OrElse CurrentDomainComputersInfo.Count = 0 Then Return Nothing

            Dim typeComputerInfos As New List(Of ComputerInfo)

            For Each compInfo In CurrentDomainComputersInfo
                ' ExistsComputerRole lets a computer that holds several roles appear in the result
                ' for each of them.
                If compInfo.ExistsComputerRole(searchComputerRole) AndAlso
                Not typeComputerInfos.Contains(compInfo) Then
                    typeComputerInfos.Add(compInfo)
                End If
            Next

            Return typeComputerInfos
        End Function

        ''' <summary>
        ''' Проверяет версию существующего списка
        ''' </summary>
        ''' <param name="provider"></param>
        ''' <param name="environmentInfo"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function CheckVersionOrCreateNewEnvironmentInfo(provider As Provider,
                                                                      environmentInfo As EnvironmentInfo) As EnvironmentInfo
            Dim resultVersion As Common.ResultCompare = Common.ResultCompare.Equals
            Dim create As Boolean = False

            ' A missing snapshot, or one without a version stamp, is treated as older than the
            ' current format.
            If environmentInfo Is Nothing OrElse String.IsNullOrEmpty(environmentInfo.VersionOfGetStatistics) Then
                resultVersion = Common.ResultCompare.FirstLess
                create = True
            End If

            If Not create Then
                resultVersion = Common.CheckVersionFromXML(environmentInfo.VersionOfGetStatistics)

                ' Only FirstLess forces a new object. Equals and FirstMore keep the given snapshot
                ' as it is.
                Select Case resultVersion
                    'Версия из файла меньше текущего. Нужно создавать новый объект xml.
                    Case Common.ResultCompare.FirstLess
                        create = True
                    Case Common.ResultCompare.FirstMore
                    Case Else
                End Select
            End If

            Dim result As EnvironmentInfo = Nothing
            If create Then
                ' The fresh object has empty lists and is stamped with MergedVersion, so the next
                ' check finds it current.
                result = New EnvironmentInfo
                result.VersionOfGetStatistics = Common.MergedVersion.ToString
                resultVersion = Common.ResultCompare.Equals
            Else
                result = environmentInfo
            End If

            Return result
        End Function

        Private Shared Sub CheckCurrentComputerInEnvironmentInfo(provider As Provider, ByRef environmentInfo As EnvironmentInfo, sourceServiceType As ConfigurationEnum)
            ' An Unknown service type or a missing snapshot is logged as a debug exception and
            ' ends the call.
            If sourceServiceType = ConfigurationEnum.Unknown Then
                Log.LogException.ThrowDebugExceptionFromClient(provider, "Debug exception: Wrong argument sourceServiceType in CheckCurrentComputerInEnvironmentInfo", False)
                Exit Sub
            End If

            If environmentInfo Is Nothing Then
                Log.LogException.ThrowDebugExceptionFromClient(provider, "Debug exception: Wrong argument environmentInfo in CheckCurrentComputerInEnvironmentInfo", False)
                Exit Sub
            End If

            Dim versionResult As Common.ResultCompare = Common.CheckVersionFromXML(environmentInfo.VersionOfGetStatistics)

            If versionResult = Common.ResultCompare.FirstMore Then
                Dim computerName = System.Environment.MachineName
            End If

        End Sub

#Region "Debug"

        ''' <summary>
        ''' Writes only when the debug marker file exists. Every exception is swallowed, so logging
        ''' can never interrupt a refresh.
        ''' </summary>
        Private Shared Sub Debug_LogForSetFreeSpaceDisk(typeOfDisk As String, driveFreeSpaceInMegabytes As Integer)
            Try
                If General.Debug_CheckExistsDebugFile("DEBUG_104916.txt") Then
                    General.Track(String.Format("SetFreeeSpaceForSQLServer set FreeDiskSpace for {0} drive: {1}",
                                                        typeOfDisk,
                                                        driveFreeSpaceInMegabytes),
                                          "operationlog.txt")
                End If
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Empty messages are ignored. The rest get a fixed tag and indentation before being
        ''' written under the same marker-file condition.
        ''' </summary>
        Private Shared Sub Debug_WriteToOperationLog(msg As String)
            Try
                If String.IsNullOrEmpty(msg) Then Exit Sub

                msg = "104916" + vbCrLf + vbTab + vbTab + msg

                If General.Debug_CheckExistsDebugFile("DEBUG_104916.txt") Then
                    General.Track(msg, "operationlog.txt")
                End If
            Catch ex As Exception

            End Try
        End Sub

#End Region

#End Region

    End Class

End Namespace
