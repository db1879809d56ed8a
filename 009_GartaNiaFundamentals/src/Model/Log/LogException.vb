' Builds exception records, enriches them with host, operating system, Office and assembly
' details, and hands them to provider.LogException.Save. Most public Log and LogFrom entry points
' create an entry through the private constructor. The constructor fixes the ExceptionType and,
' for some types, looks up the local host name and address. The entry then goes to the private Log
' function, which fills the environment fields and saves it. MultipleLog adds throttling on top:
' lock-guarded prefix timestamps and static last-message state suppress repeats, and long messages
' are split into numbered parts. ToXml and FromXml turn an entry into attributes of an XML element
' and back, and the remaining members are debugging helpers.
Option Strict On
Option Explicit On
Option Infer Off

Imports GartaNia.Fundamentals.Model.Providers

Imports System.IO
Imports System.Xml
Imports GartaNia.Fundamentals.Model.PerfomanceTest
Imports GartaNia.Functions
Imports System.Runtime.InteropServices

Namespace Model.Log

    Partial Public Class LogException
        Inherits GartaNiaObject

        ''' <summary>
        ''' The private constructor chains to this one, and FromXml calls it directly. It does no
        ''' DNS lookup, so the id is 0 and Hostname, IPAddress and RequestedUrl start empty until
        ''' they are filled from XML or by the caller.
        ''' </summary>
        Friend Sub New(provider As Provider)
            MyBase.New(provider)
            Me._LogExceptionId = 0
            Me._IPAddress = String.Empty
            Me._Hostname = String.Empty
            Me.RequestedUrl = ""

        End Sub

        ''' <summary>
        ''' Every logging path creates its entry here. The host lookup is skipped for Server,
        ''' Outlook, WordAddIn, DataBase and GartaNiaWebEdition, which leaves both fields empty. For
        ''' those types, the Log overload taking host parameters or the ComputerInfo address can
        ''' fill them later.
        ''' </summary>
        Private Sub New(provider As Provider, exceptionText As String, exceptionType As ExceptionType)
            Me.New(provider)

            Me.ExceptionType = exceptionType
            Me.ExceptionString = exceptionText

            If (Not exceptionType = GartaNia.Fundamentals.Model.Log.ExceptionType.Server And
                Not exceptionType = GartaNia.Fundamentals.Model.Log.ExceptionType.Outlook And
                Not exceptionType = GartaNia.Fundamentals.Model.Log.ExceptionType.WordAddIn And
                Not exceptionType = GartaNia.Fundamentals.Model.Log.ExceptionType.DataBase And
                Not exceptionType = GartaNia.Fundamentals.Model.Log.ExceptionType.GartaNiaWebEdition) Then

                ' Any DNS failure is swallowed. If GetHostName succeeds but the address lookup
                ' fails, Hostname stays set and IPAddress stays empty. Only the first address in
                ' the returned list is used.
                Try
                    Me.Hostname = System.Net.Dns.GetHostName()
                    Me.IPAddress = System.Net.Dns.GetHostByName(Me.Hostname).AddressList(0).ToString()

                Catch ex As Exception
                End Try
            End If

        End Sub

#Region " Properties "

        ''' <summary>
        ''' FromXml sets it from the stored record; new entries leave it at 0.
        ''' </summary>
        Public Property LogExceptionId As Integer
        Public Property ExceptionType As ExceptionType
        Public Property UserId As Integer

        ''' <summary>
        ''' The MaxLength constants give length limits for the matching properties. Within this
        ''' class only ExceptionStringMaxLength is acted on, by MultipleLog's splitting.
        ''' </summary>
        Public Const UserNameMaxLength As Integer = 255
        Public Property UserName As String

        Public Property UtcDateTime As Date

        ''' <summary>
        ''' MultipleLog writes messages up to this length as one entry and splits longer ones into
        ''' parts that each fit within it.
        ''' </summary>
        Public Const ExceptionStringMaxLength As Integer = 2970
        Public Property ExceptionString As String

        Public Const ClientOSMaxLength As Integer = 50
        Public Property ClientOS As String

        Public Const ClientOSVersionMaxLength As Integer = 50
        Public Property ClientOSVersion As String

        Public Const GartaNiaVersionMaxLength As Integer = 50
        Public Property GartaNiaVersion As String

        Public Const OfficeVersionMaxLengthg As Integer = 50
        Public Property OfficeVersion As String

        ''' <summary>
        ''' The private Log function overwrites it with its isTryCatched argument just before
        ''' saving.
        ''' </summary>
        Public Property IsTryCatched As Boolean

        ''' <summary>
        ''' 16 characters hold a dotted IPv4 address, which is at most 15 characters.
        ''' </summary>
        Public Const IPAddressMaxLength As Integer = 16
        Public Property IPAddress As String

        Public Const HostnameMaxLength As Integer = 255
        Public Property Hostname As String

        Public Const RequestedUrlMaxLength As Integer = 3000
        Public Property RequestedUrl As String

#End Region

#Region " Methodes "

        ''' <summary>
        ''' Logs a message with a caller-chosen type through the private constructor and the private
        ''' Log. A null provider returns at once, and any failure while building or saving is
        ''' swallowed. The Finally block still runs after that early Return, so every call blocks
        ''' for a full garbage collection and pending finalizers.
        ''' </summary>
        Public Shared Sub Log(provider As Provider, exceptionMessage As String,
                              exceptionType As ExceptionType, isTryCatched As Boolean)
            Try
                If provider Is Nothing Then Return

                If TypeOf (provider) Is Providers.WebService.Provider Then
                    ' When multi-threading is used; it prevents problems when multiple providers
                    ' use the same SOAP client causing too many Web Service call to run 
                    ' simultaneously
                    provider = CType(provider, Providers.WebService.Provider).Clone()
                End If
                Dim newLogException As LogException = New LogException(provider, exceptionMessage, exceptionType)

                LogException.Log(provider, newLogException, isTryCatched)

            Catch ex As Exception
                ' The try-catch is done to get Visual Studio to not brake on exceptions
                ' in LogException.Log(). It should never through an exception to the
                ' client anyway.
            Finally
                System.GC.Collect()
                System.GC.WaitForPendingFinalizers()
            End Try
        End Sub

        ''' <summary>
        ''' Works like the four-argument Log, but fills Hostname and IPAddress from the given values
        ''' when the constructor left them empty. A non-empty lookup result is never replaced, so
        ''' for a Client entry whose lookup succeeded, the constructor's own host and address are
        ''' kept.
        ''' </summary>
        Public Shared Sub Log(provider As Provider, exceptionMessage As String,
                              exceptionType As ExceptionType, isTryCatched As Boolean, hostnameParameter As String, iPAddressParameter As String)
            Try

                If TypeOf (provider) Is Providers.WebService.Provider Then
                    ' When multi-threading is used; it prevents problems when multiple providers
                    ' use the same SOAP client causing too many Web Service call to run 
                    ' simultaneously
                    provider = CType(provider, Providers.WebService.Provider).Clone()
                End If
                Dim newLogException As LogException = New LogException(provider, exceptionMessage, exceptionType)

                ' Try and get IPAddress and Hostname from DataBase from Client or Service calles
                If Not newLogException Is Nothing Then
                    ' Example: for a Server entry IPAddress is empty after construction, so a
                    ' non-empty iPAddressParameter is copied in. An empty parameter leaves it
                    ' empty for ComputerInfo to fill in the private Log.
                    If String.IsNullOrEmpty(newLogException.IPAddress) AndAlso Not String.IsNullOrEmpty(iPAddressParameter) Then
                        newLogException.IPAddress = iPAddressParameter
                    End If
                    If String.IsNullOrEmpty(newLogException.Hostname) AndAlso Not String.IsNullOrEmpty(hostnameParameter) Then
                        newLogException.Hostname = hostnameParameter
                    End If
                End If

                LogException.Log(provider, newLogException, isTryCatched)

            Catch ex As Exception
                ' The try-catch is done to get Visual Studio to not brake on exceptions
                ' in LogException.Log(). It should never through an exception to the
                ' client anyway.
            Finally
                System.GC.Collect()
                System.GC.WaitForPendingFinalizers()
            End Try
        End Sub

        ''' <summary>
        ''' Should ONLY be called from the client and never from WebService, ScheduledTask or the Word Add-In.
        ''' </summary>
        Public Shared Sub LogFromClient(provider As Provider, exceptionMessage As String, Optional isTryCatched As Boolean = False, Optional isNecessaryToSave As Boolean = True)
            ' Without isNecessaryToSave the message is only traced, not saved on the server.
            If Not isNecessaryToSave Then
                ' On this path no entry is built or saved and no garbage collection is forced; the
                ' text reaches only the configured trace listeners.
                Trace.WriteLine(exceptionMessage, "GartaNia client exception")
                Return
            End If
            Try
                ' Unlike the Log overloads, every provider is cloned here, not only web-service
                ' providers. A null provider throws at Clone, the Catch swallows it, and nothing
                ' is logged.
                provider = CType(provider.Clone(), Provider)

                Dim newLogException As LogException = New LogException(provider, exceptionMessage, GartaNia.Fundamentals.Model.Log.ExceptionType.Client)

                LogException.Log(provider, newLogException, isTryCatched)

            Catch ex As Exception
                ' The try-catch is done to get Visual Studio to not brake on exceptions
                ' in LogException.Log(). It should never through an exception to the
                ' client anyway.
            Finally
                System.GC.Collect()
                System.GC.WaitForPendingFinalizers()
            End Try
        End Sub

        ''' <summary>
        ''' Should ONLY be called from the client and never from WebService, ScheduledTask or the Word Add-In.
        ''' </summary>
        Public Shared Sub LogFromClient(provider As Provider, exception As Exception, Optional isTryCatched As Boolean = False)
            ' Joins Message and StackTrace with a line break. isNecessaryToSave keeps its default
            ' True, so this overload always takes the saving path rather than only tracing.
            LogFromClient(provider, exception.Message + vbNewLine + exception.StackTrace, isTryCatched)
        End Sub

        ''' <summary>
        ''' 100351 Должна появиться отключаемая по настройке запись ошибок мобильной версии в ОБЩУЮ базу данных ошибок GartaNia. Хранимая при этом ошибка - выкинутый "пользователю" Exception. 
        ''' 
        ''' </summary>
        Public Shared Sub LogFromMobile(provider As Provider, exceptionMessage As String, Optional isTryCatched As Boolean = False, Optional requestedUrl As String = "")
            ' No provider clone and no forced garbage collection happen here. requestedUrl reaches
            ' the private Log, which keeps it because the type is Mobile.
            Try
                Dim newLogException As LogException = New LogException(provider, exceptionMessage, GartaNia.Fundamentals.Model.Log.ExceptionType.Mobile)
                LogException.Log(provider, newLogException, isTryCatched, requestedUrl)

            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' 100352 Должна появиться отключаемая по настройке запись ошибок Web Edition в ОБЩУЮ базу данных ошибок GartaNia. Хранимая при этом ошибка - выкинутый "пользователю" Exception. 
        ''' 
        ''' </summary>
        Public Shared Function LogFromGartaNiaWebEdition(provider As Provider, exceptionMessage As String, Optional isTryCatched As Boolean = False, Optional requestedUrl As String = "") As Integer
            ' Returns the value from provider.LogException.Save. If anything throws, the Catch
            ' falls through to End Function and the function returns 0, the default Integer value.
            Try
                Dim newLogException As LogException = New LogException(provider, exceptionMessage, GartaNia.Fundamentals.Model.Log.ExceptionType.GartaNiaWebEdition)
                Return LogException.Log(provider, newLogException, isTryCatched, requestedUrl)

            Catch ex As Exception

            End Try
        End Function

        ''' <summary>
        ''' 100555 LogFromOWA
        ''' </summary>
        Public Shared Function LogFromOWA(provider As Provider, exceptionMessage As String, Optional isTryCatched As Boolean = False, Optional requestedUrl As String = "") As Integer
            ' Returns Save's value, or 0 after a swallowed failure. The type is OWA, so the
            ' constructor's host lookup runs; requestedUrl is passed on but the entry's
            ' RequestedUrl stays empty.
            Try
                Dim newLogException As LogException = New LogException(provider, exceptionMessage, GartaNia.Fundamentals.Model.Log.ExceptionType.OWA)
                Return LogException.Log(provider, newLogException, isTryCatched, requestedUrl)

            Catch ex As Exception

            End Try
        End Function

        ''' <summary>
        ''' ToString includes the exception type, message and stack trace; a null exception does
        ''' nothing.
        ''' </summary>
        Public Shared Sub ThrowDebugExceptionFromClient(provider As Provider, exception As Exception, isTryCatched As Boolean)
            If exception IsNot Nothing Then
                LogException.ThrowDebugExceptionFromClient(provider, exception.ToString, isTryCatched)
            End If
        End Sub

        Public Shared Sub ThrowDebugExceptionFromClient(provider As Provider, exceptionMessage As String, isTryCatched As Boolean)
            If String.IsNullOrEmpty(exceptionMessage) Then
                Return
            End If

        End Sub

        ''' <summary>
        ''' Word add-in entries skip the constructor's host lookup, so Hostname stays empty and
        ''' IPAddress can come only from ComputerInfo in the private Log. No provider clone is made.
        ''' </summary>
        Public Shared Sub LogFromWordAddIn(provider As Provider, exceptionMessage As String, isTryCatched As Boolean)
            Try
                Dim newLogException As LogException = New LogException(provider, exceptionMessage, GartaNia.Fundamentals.Model.Log.ExceptionType.WordAddIn)
                LogException.Log(provider, newLogException, isTryCatched)

            Catch ex As Exception
                ' The try-catch is done to get Visual Studio to not brake on exceptions
                ' in LogException.Log(). It should never through an exception to the
                ' client anyway.
            Finally
                System.GC.Collect()
                System.GC.WaitForPendingFinalizers()
            End Try
        End Sub

        ''' <summary>
        ''' Should ONLY be called from the client and never from WebService, ScheduledTask or the Word Add-In.
        ''' </summary>
        Public Shared Sub LogFromOutlook(provider As Provider, exceptionMessage As String, Optional isTryCatched As Boolean = False)
            ' The Outlook type also skips the host lookup. The entry is saved through the same
            ' provider instance the caller passed.
            Try
                Dim newLogException As LogException = New LogException(provider, exceptionMessage, GartaNia.Fundamentals.Model.Log.ExceptionType.Outlook)
                LogException.Log(provider, newLogException, isTryCatched)

            Catch ex As Exception
                ' The try-catch is done to get Visual Studio to not brake on exceptions
                ' in LogException.Log(). It should never through an exception to the
                ' client anyway.
            Finally
                System.GC.Collect()
                System.GC.WaitForPendingFinalizers()
            End Try
        End Sub

        ''' <summary>
        ''' Should ONLY be called from the client and never from WebService, ScheduledTask or the Word Add-In.
        ''' </summary>
        Public Shared Sub LogFromOutlook(provider As Provider, exception As Exception, Optional isTryCatched As Boolean = False)
            ' Message and stack trace are joined with a line break, as in the client and server
            ' overloads.
            LogFromOutlook(provider, exception.Message + vbNewLine + exception.StackTrace, isTryCatched)
        End Sub

        ''' <summary>
        ''' Should ONLY be called from the server or the scheduled task and never from the client or Word Add-In.
        ''' </summary>
        Public Shared Sub LogFromServer(provider As Provider, exceptionMessage As String, Optional isTryCatched As Boolean = False)
            Try
                ' Server entries skip the constructor's host lookup, so only ComputerInfo can
                ' supply an address.
                Dim newLogException As LogException = New LogException(provider, exceptionMessage, GartaNia.Fundamentals.Model.Log.ExceptionType.Server)
                LogException.Log(provider, newLogException, isTryCatched)

            Catch ex As Exception
                ' The try-catch is done to get Visual Studio to not brake on exceptions
                ' in LogException.Log(). It should never through an exception to the
                ' client anyway.
            Finally
                System.GC.Collect()
                System.GC.WaitForPendingFinalizers()
            End Try
        End Sub

        ''' <summary>
        ''' Should ONLY be called from the server or the scheduled task and never from the client or Word Add-In.
        ''' </summary>
        Public Shared Sub LogFromServer(provider As Provider, exception As Exception, Optional isTryCatched As Boolean = False)
            LogFromServer(provider, exception.Message + vbNewLine + exception.StackTrace, isTryCatched)
        End Sub

#Region "MultipleLog"
        ''' <summary>
        ''' Maps each prefix to the time it was last allowed through. PrefixExceptionDict creates it
        ''' on first use, and this class reads and writes it only while holding
        ''' _PrefixExceptionLock.
        ''' </summary>
        Private Shared _PrefixExceptinDict As Dictionary(Of String, Date)
        ''' <summary>
        ''' Serialises the prefix check and the cleanup so that concurrent MultipleLog calls never
        ''' write the Dictionary at the same time.
        ''' </summary>
        Private Shared ReadOnly _PrefixExceptionLock As New Object()

        ''' <summary>
        ''' This property is reached only inside the two SyncLock blocks in this class, so two
        ''' threads cannot each create a dictionary.
        ''' </summary>
        Private Shared ReadOnly Property PrefixExceptionDict() As Dictionary(Of String, Date)
            Get
                If _PrefixExceptinDict Is Nothing Then
                    _PrefixExceptinDict = New Dictionary(Of String, Date)
                End If
                Return _PrefixExceptinDict
            End Get
        End Property

        ''' <summary>
        ''' Drops prefixes last allowed more than twice DELAY_SECONDS_FOR_MULTIPLELOG ago (18000
        ''' seconds, five hours), or five or more days ago. Example: a prefix stamped six hours ago
        ''' is removed, and the next call with it counts as new. A prefix stamped three hours ago
        ''' stays.
        ''' </summary>
        Private Shared Sub MultipleLogClearPrefixExceptionDictByOldRecords()
            Try
                SyncLock _PrefixExceptionLock
                If PrefixExceptionDict Is Nothing Then Return

                ' Keys are collected first and removed afterwards, because removing from a
                ' Dictionary while enumerating its Keys throws InvalidOperationException.
                Dim keyListForRemoving As List(Of String) = New List(Of String)

                For Each key As String In PrefixExceptionDict.Keys
                    Dim len As TimeSpan = New TimeSpan(0)
                    len = DateTime.Now.Subtract(PrefixExceptionDict(key))
                    If len.TotalDays < 5 Then
                        If (len.TotalSeconds > (LogException.DELAY_SECONDS_FOR_MULTIPLELOG * 2)) Then
                            keyListForRemoving.Add(key)
                        End If
                    Else
                        keyListForRemoving.Add(key)
                    End If
                Next

                If keyListForRemoving.Count > 0 Then
                    For Each key As String In keyListForRemoving
                        If PrefixExceptionDict.ContainsKey(key) Then
                            PrefixExceptionDict.Remove(key)
                        End If
                    Next
                End If
                End SyncLock

            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' 9000 seconds is two and a half hours, the minimum gap between two entries with the same
        ''' prefix.
        ''' </summary>
        Const DELAY_SECONDS_FOR_MULTIPLELOG As Integer = 9000

        ''' <summary>
        ''' Decides whether a prefix may be logged now and stamps it when it may. Example: first
        ''' seen at 10:00, it returns True and stores 10:00. At 11:00 (3600 seconds) it returns
        ''' False and keeps 10:00; at 12:40 (9600 seconds) it returns True and stores 12:40. Any
        ''' exception returns False, so a failure suppresses the entry rather than logging it.
        ''' </summary>
        Private Shared Function MultipleLogCheckPrefixForAddLog(prefixException As String) As Boolean
            Try
                SyncLock _PrefixExceptionLock
                If PrefixExceptionDict Is Nothing Then Return False

                Dim resultFound As Boolean = False

                If PrefixExceptionDict.ContainsKey(prefixException) Then
                    Dim len As TimeSpan = New TimeSpan(0)
                    len = DateTime.Now.Subtract(PrefixExceptionDict(prefixException))

                    ' An entry five or more days old returns False without being refreshed. The
                    ' cleanup that MultipleLog runs next removes it, so the following call adds it
                    ' again as new.
                    If len.TotalDays < 5 Then
                        If (len.TotalSeconds < DELAY_SECONDS_FOR_MULTIPLELOG) Then
                            resultFound = False
                        Else
                            resultFound = True
                            PrefixExceptionDict(prefixException) = DateTime.Now
                        End If
                    End If
                Else
                    PrefixExceptionDict.Add(prefixException, DateTime.Now)
                    resultFound = True
                End If

                ' Returning inside SyncLock still releases the lock.
                Return resultFound
                End SyncLock
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <param name="maxCountParts">1-9</param>
        Public Shared Sub MultipleLog(provider As Provider, prefixException As String, exceptionMessage As String, exceptionType As ExceptionType, isTryCatched As Boolean, maxCountParts As Integer)
            ' Throttles by prefix: "prefix - message" goes to the other MultipleLog overload at
            ' most once per DELAY_SECONDS_FOR_MULTIPLELOG for each prefix, and then old prefixes
            ' are purged. A null provider or an empty prefix or message returns without touching
            ' the dictionary.
            Try
                If provider Is Nothing Then Return
                If String.IsNullOrEmpty(prefixException) OrElse String.IsNullOrEmpty(exceptionMessage) Then Return

                If LogException.MultipleLogCheckPrefixForAddLog(prefixException) Then
                    LogException.MultipleLog(provider, prefixException + " - " + exceptionMessage, exceptionType, isTryCatched, maxCountParts)
                End If

                ' Cleanup runs on every call that passed the argument checks, whether or not
                ' anything was logged.
                LogException.MultipleLogClearPrefixExceptionDictByOldRecords()

            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Для предотвращения дублирующихся записей в LogException при многопоточном цикле со множеством ошибок
        ''' А точнее по одной записи от каждого потока
        ''' Применение: при отладки DynamicLines
        ''' </summary>
        ''' <param name="maxCountParts">1-9</param>
        Public Shared Sub MultipleLog(provider As Provider, exceptionMessage As String, exceptionType As ExceptionType, isTryCatched As Boolean, maxCountParts As Integer)
            ' These checks return before the Try, so the Finally block does not update the
            ' last-message state for such calls.
            If provider Is Nothing Then Return
            If String.IsNullOrEmpty(exceptionMessage) Then Return

            Dim compareString As String = String.Empty

            ' Static locals in a Shared method keep one value across all calls from every caller,
            ' not one per thread.
            Static lastExceptionString As String = String.Empty
            Static lastExceptionDateTime As DateTime

            Try
                ' Only the first 50 characters are compared, so messages that differ only after
                ' that count as the same.
                If (exceptionMessage.Length > 50) Then
                    compareString = exceptionMessage.Substring(0, 50)

                Else
                    compareString = exceptionMessage
                End If

                Dim lastLen As New TimeSpan(0)
                ' On the first call lastExceptionDateTime is the default Date, so the gap is far
                ' over five days, sameDate is False and the message is not suppressed.
                lastLen = DateTime.Now.Subtract(lastExceptionDateTime)

                Dim sameDate As Boolean = True
                If lastLen.TotalDays > 5 Then
                    sameDate = False
                End If

                ' Suppresses only an immediate repeat: the same first 50 characters within 200 ms
                ' of the previous call. Example: two threads failing with the same message 80 ms
                ' apart produce one entry, and a third call 300 ms after the second is logged.
                If (sameDate AndAlso Not String.IsNullOrEmpty(lastExceptionString) AndAlso
                    (lastLen.TotalMilliseconds < 200 And compareString = lastExceptionString)) Then
                    Return
                End If

                Dim clientIPAddress As String = String.Empty
                Dim clientHostName As String = String.Empty
                Try
                    clientHostName = System.Net.Dns.GetHostName()
                    ' The local machine's names are passed down. The Log overload uses them only
                    ' where the constructor left Hostname or IPAddress empty. The constructor
                    ' leaves them empty for Server, Outlook, WordAddIn, DataBase and
                    ' GartaNiaWebEdition, and also when the lookup failed.
                    clientIPAddress = System.Net.Dns.GetHostByName(clientHostName).AddressList(0).ToString()
                Catch ex As Exception
                End Try

                ' Clamps to 1 through 9, so 0 becomes 1 and 12 becomes 9.
                If maxCountParts < 1 Then maxCountParts = 1
                If maxCountParts > 9 Then maxCountParts = 9

                ' A message that fits in one entry is logged as it is, without a Part header.
                If exceptionMessage.Length <= ExceptionStringMaxLength Then
                    LogException.Log(provider, exceptionMessage, exceptionType, isTryCatched, clientHostName, clientIPAddress)
                    Return
                End If

                ' The chunk limit is 2970 - 8 - 5 = 2957. That leaves room for the header added
                ' below: for a single-digit part number, "Part n" plus vbNewLine takes 8
                ' characters.
                Dim splitList As List(Of String) = Gartania.StringHelperFunctions.[String].SplitLongTextToList(exceptionMessage, ((ExceptionStringMaxLength - "Part {0}".Length) - 5))
                If splitList Is Nothing OrElse splitList.Count = 0 Then Return

                Dim partNumber As Integer = 0

                For Each str As String In splitList
                    ' partNumber starts at 0 and the loop stops once it reaches
                    ' maxCountParts. Parts "Part 0" through "Part maxCountParts - 1" are therefore
                    ' written, so up to maxCountParts entries. With the clamp at 9 that is at
                    ' most 9 entries, and any remaining text is dropped.
                    If partNumber >= maxCountParts Then Exit For
                    ' Parts after the first are written 50 ms apart; the first is written at once.
                    If partNumber > 0 Then System.Threading.Thread.Sleep(50)
                    str = String.Format("Part {0}", partNumber) + vbNewLine + str
                    LogException.Log(provider, str, exceptionType, isTryCatched, clientHostName, clientIPAddress)

                    'Save it after the call because on failure we do not want to save it
                    partNumber += 1
                Next

            Catch ex As Exception
            Finally
                ' This runs even after the early returns inside the Try, so a suppressed repeat
                ' also refreshes the timestamp. A steady stream of identical messages each under
                ' 200 ms apart therefore stays suppressed.
                Try
                    If (exceptionMessage.Length > 50) Then
                        lastExceptionString = exceptionMessage.Substring(0, 50)
                    Else
                        lastExceptionString = exceptionMessage
                    End If

                    lastExceptionDateTime = DateTime.Now

                Catch ex As Exception
                End Try
            End Try
        End Sub
#End Region

        ''' <summary>
        ''' Logs with a caller-chosen type and isTryCatched fixed to False. Unlike the four-argument
        ''' Log, it has no provider null check and makes no provider clone.
        ''' </summary>
        Public Shared Sub LogFromService(provider As Provider, exceptionMessage As String, exceptionType As ExceptionType)
            Try
                Dim newLogException As LogException = New LogException(provider, exceptionMessage, exceptionType)
                LogException.Log(provider, newLogException, False)

            Catch ex As Exception
                ' The try-catch is done to get Visual Studio to not brake on exceptions
                ' in LogException.Log(). It should never through an exception to the
                ' client anyway.
            Finally
                System.GC.Collect()
                System.GC.WaitForPendingFinalizers()
            End Try
        End Sub

        ''' <summary>
        ''' Passes an empty RequestedUrl, which leaves the entry's RequestedUrl unchanged.
        ''' </summary>
        Private Shared Function Log(provider As Provider,
                                    exceptionEntry As LogException,
                                    isTryCatched As Boolean) As Integer

            Return LogException.Log(provider, exceptionEntry, isTryCatched, String.Empty)

        End Function

        ''' <summary>
        ''' Fills the environment fields and saves the entry, returning Save's result. Exceptions
        ''' from ComputerInfo go to the event log and the runtime fallback below is used. Exceptions
        ''' from Save propagate to the public callers, and every one of them swallows it.
        ''' </summary>
        Private Shared Function Log(provider As Provider,
                                    exceptionEntry As LogException,
                                    isTryCatched As Boolean,
                                    RequestedUrl As String) As Integer

            exceptionEntry.IsTryCatched = isTryCatched

            Dim operatingSystem As String = String.Empty
            Dim operatingSystemVersion As String = String.Empty
            Dim officeVersionText As String = String.Empty
            Dim computerInformation As ComputerInfo = Nothing
            Try
                computerInformation = EnvironmentStatisticsHelper.ComputerInfo(provider)
            Catch ex As Exception
                EventViewerLog.WriteEventViewerLog(ex, EventLogEntryType.Error)
            End Try

            ' Each part is added only when it is non-empty. Example: an empty OperatingSystem with
            ' OSArchitecture set gives text with a leading space, and an empty Version with
            ' OSVersionReleaseId set gives text starting with " (".
            If computerInformation IsNot Nothing Then
                If Not String.IsNullOrEmpty(computerInformation.OperatingSystem) Then
                    operatingSystem = computerInformation.OperatingSystem
                End If
                If (Not String.IsNullOrEmpty(computerInformation.OSArchitecture)) Then
                    operatingSystem = operatingSystem + " " + computerInformation.OSArchitecture
                End If

                If Not String.IsNullOrEmpty(computerInformation.Version) Then
                    operatingSystemVersion = computerInformation.Version
                End If

                If Not String.IsNullOrEmpty(computerInformation.OSVersionReleaseId) Then
                    operatingSystemVersion = operatingSystemVersion + " (" + computerInformation.OSVersionReleaseId + ")"
                End If

                If (Not String.IsNullOrEmpty(computerInformation.OfficeVersion)) Then
                    officeVersionText = computerInformation.OfficeVersion
                End If

                ' The ComputerInfo address is only a fallback, used when neither the constructor
                ' nor a caller-supplied value filled IPAddress.
                If (Not String.IsNullOrEmpty(computerInformation.IPAddress)) Then
                    If String.IsNullOrEmpty(exceptionEntry.IPAddress) Then
                        exceptionEntry.IPAddress = computerInformation.IPAddress
                    End If
                End If
            Else
                ' Without ComputerInfo, the runtime describes the machine the process runs on:
                ' OSDescription becomes the OS, and the Architecture enum name, such as X64,
                ' becomes the version.
                operatingSystem = Runtime.InteropServices.RuntimeInformation.OSDescription
                operatingSystemVersion = Runtime.InteropServices.RuntimeInformation.OSArchitecture.ToString

                ' A single space is stored as the Office version in this case.
                officeVersionText = " " '' No way to access it from a server. 
            End If

            exceptionEntry.ClientOS = operatingSystem
            exceptionEntry.ClientOSVersion = operatingSystemVersion
            ' This is the version of the assembly containing this class, not of the calling
            ' application.
            exceptionEntry.GartaNiaVersion = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString()
            exceptionEntry.OfficeVersion = officeVersionText

            'New 100352 & 100351
            If exceptionEntry.ExceptionType = ExceptionType.GartaNiaWebEdition OrElse
               exceptionEntry.ExceptionType = ExceptionType.Mobile Then
                ' RequestedUrl is stored only for GartaNiaWebEdition and Mobile entries. For any
                ' other type the argument has no effect.
                If (Not String.IsNullOrEmpty(RequestedUrl)) Then
                    exceptionEntry.RequestedUrl = RequestedUrl
                End If
            End If

            ' The save is delegated to the provider's LogException component, and its return value
            ' is passed back unchanged.
            Return provider.LogException.Save(exceptionEntry)

        End Function

        ''' <summary>
        ''' Throws ArgumentNullException for a null provider; otherwise it returns the list that the
        ''' provider's LogException component gives.
        ''' </summary>
        Public Shared Function GetUnsended(provider As Provider) As GartaNiaObjectList(Of LogException)
            If (provider Is Nothing) Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.LogException.GetUnsended
        End Function

        ''' <summary>
        ''' Entries are identified here by their exception text, not by LogExceptionId.
        ''' </summary>
        Public Shared Sub MarkAsSended(provider As Provider, exceptionString As String)
            If (provider Is Nothing) Then
                Throw New ArgumentNullException("provider")
            End If

            provider.LogException.MarkAsSended(exceptionString)
        End Sub

        ''' <summary>
        ''' ExceptionType is written as its numeric value, which FromXml reads back with CType. The
        ''' attribute names here must match those FromXml reads.
        ''' </summary>
        Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
            Dim element As XmlElement = MyBase.ToXml(parentElement)

            SetAttribute(element, "logExceptionId", Me.LogExceptionId)
            SetAttribute(element, "exceptionType", CInt(Me.ExceptionType).ToString())
            SetAttribute(element, "userId", Me.UserId)
            SetAttribute(element, "userName", Me.UserName)
            SetAttribute(element, "utcDateTime", Me.UtcDateTime)
            SetAttribute(element, "exceptionString", Me.ExceptionString)
            SetAttribute(element, "clientOS", Me.ClientOS)
            SetAttribute(element, "clientOSVersion", Me.ClientOSVersion)
            SetAttribute(element, "gartaNiaVersion", Me.GartaNiaVersion)
            SetAttribute(element, "officeVersion", Me.OfficeVersion)
            SetAttribute(element, "isTryCatched", Me.IsTryCatched)
            SetAttribute(element, "ipAddress", Me.IPAddress)
            SetAttribute(element, "hostname", Me.Hostname)

            SetAttribute(element, "requestedUrl", Me.RequestedUrl)

            Return element
        End Function

        ''' <summary>
        ''' Accepts only an element whose name equals the class name; any other name throws
        ''' ArgumentException. The entry is built with the Friend constructor, so no DNS lookup
        ''' replaces the stored Hostname and IPAddress.
        ''' </summary>
        Public Shared Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As LogException
            If currentElement.Name <> GetType(LogException).Name Then
                Throw New ArgumentException(
                    String.Format(
                        "The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.",
                        GetType(LogEntry).Name,
                        currentElement.Name))
            End If

            Dim result As New LogException(provider)
            With result
                .LogExceptionId = GetInteger(currentElement, "logExceptionId")
                .ExceptionType = CType(GetInteger(currentElement, "exceptionType"), ExceptionType)
                .UserId = GetInteger(currentElement, "userId")
                .UserName = GetString(currentElement, "userName")
                .UtcDateTime = GetDate(currentElement, "utcDateTime")
                .ExceptionString = GetString(currentElement, "exceptionString")
                .ClientOS = GetString(currentElement, "clientOS")
                .ClientOSVersion = GetString(currentElement, "clientOSVersion")
                .GartaNiaVersion = GetString(currentElement, "gartaNiaVersion")
                .OfficeVersion = GetString(currentElement, "officeVersion")
                .IsTryCatched = GetBoolean(currentElement, "isTryCatched")
                .IPAddress = GetString(currentElement, "ipAddress")
                .Hostname = GetString(currentElement, "hostname")
                ' requestedUrl is optional in the XML; when it is absent, RequestedUrl keeps the
                ' empty string set by the constructor.
                If (currentElement.Attributes("requestedUrl") IsNot Nothing) Then .RequestedUrl = GetString(currentElement, "requestedUrl")
            End With

            Return result
        End Function

        Public Overrides Sub Reload()

        End Sub

		''' <summary>
		''' Late-binds to the COM server registered under WORD_PROG_COM_ID, reads its Version
		''' property and returns the number before the first dot, so "16.0.5000" gives 16. It
		''' returns -1 when the ProgID is not registered, creation fails or Version is not a string.
		''' A first part that is not an integer gives 0, because TryParse writes 0 on failure.
		''' </summary>
		Public Shared Function GetOutlookVersion() As Integer
			Dim outlook As Object = Nothing
			Dim outlookVersion As Integer = -1

			Try
				Dim obj As System.Type = System.Type.GetTypeFromProgID(WORD_PROG_COM_ID)
				outlook = Activator.CreateInstance(obj)

				Dim outlookVersionString As Object = obj.InvokeMember("Version", Reflection.BindingFlags.GetProperty, Nothing, outlook, Nothing)
				If TypeOf (outlookVersionString) Is String Then
					Dim outlookVersionStrings As String() = CType(outlookVersionString, String).Split(CChar("."))

					If (outlookVersionStrings IsNot Nothing AndAlso outlookVersionStrings.Length > 0) Then
						Integer.TryParse(outlookVersionStrings(0), outlookVersion)
					End If
				End If
			Catch ex As Exception
			Finally
				' Quit is requested and the COM reference released even when reading the version
				' failed. A failing Quit does not prevent the release.
				If outlook IsNot Nothing Then
					Try
						outlook.GetType().InvokeMember("Quit", Reflection.BindingFlags.InvokeMethod, Nothing, outlook, Nothing)
					Catch ex As Exception
					End Try
					Marshal.ReleaseComObject(outlook)
				End If
				outlook = Nothing
			End Try

			Return outlookVersion
		End Function

#End Region

        Public Const DEBUG_UNKNOWN_WI As Integer = 271828182 'Recently the 10 fisrt symbols of Napier's constant (e)
        ''' <summary>
        ''' ProgID used by GetOutlookVersion to create the COM object.
        ''' </summary>
        Private Const WORD_PROG_COM_ID As String = "Word.Application"
        ''' <summary>
        ''' Machine address compared by Debug_IsNeed_Log_Always and TellMe.
        ''' </summary>
        Public Const IP_ADDRESS_FOR_LOG_ALWAYS As String = "192.168.2.142"

        ''' <summary>
        ''' Returns True only when the machine's IPv4 address equals IP_ADDRESS_FOR_LOG_ALWAYS and
        ''' the current user's account name, lowercased, equals a fixed account name. Any exception,
        ''' or a missing provider, user or account, gives False.
        ''' </summary>
        Public Shared Function Debug_IsNeed_Log_Always(provider As Provider) As Boolean
            Try
                Dim currentIPAddress As String = EnvironmentStatisticsHelper.GetIPv4Address()

                If (Not String.IsNullOrEmpty(currentIPAddress) AndAlso currentIPAddress = IP_ADDRESS_FOR_LOG_ALWAYS) Then
                    If (provider IsNot Nothing AndAlso
                        provider.CurrentUser IsNot Nothing AndAlso
                        Not String.IsNullOrEmpty(provider.CurrentUser.Account) AndAlso
                        provider.CurrentUser.Account.ToLower = "devuser") Then

                        Return True
                    End If
                End If
            Catch ex As Exception
                Return False
            End Try

            Return False
        End Function

        ''' <summary>
        ''' Write every information into a File.
        ''' </summary>
        Public Shared Sub TellMe(message As String)
            ' Appends a timestamped line to tellme.txt beside this assembly, but only when that
            ' file already exists, so creating the file switches the output on. When the file is
            ' over 2 MiB (2,097,152 bytes), it is overwritten with just the new line instead. All
            ' errors are swallowed.
            Try
                Dim AssemblyPath As String = ""
                Dim AssemblyFolder As String = ""

                ' CodeBase is a file URI. Stripping the scheme and turning backslashes into
                ' forward slashes gives a path that Path.GetDirectoryName can split.
                AssemblyPath = System.Reflection.Assembly.GetExecutingAssembly().GetName().CodeBase
                AssemblyPath = AssemblyPath.Replace("file:///", "")
                AssemblyPath = AssemblyPath.Replace("\", "/")
                AssemblyFolder = Path.GetDirectoryName(AssemblyPath)

                ' On the machine at IP_ADDRESS_FOR_LOG_ALWAYS, when the folder is none of the
                ' listed ones and a shared provider exists, the assembly folder is also logged as
                ' a Client entry. That goes through the four-argument Log, which forces a garbage
                ' collection.
                If (EnvironmentStatisticsHelper.GetIPv4Address() = LogException.IP_ADDRESS_FOR_LOG_ALWAYS) Then
                    If AssemblyFolder <> "E:\devuser\GartaNia\GartaNiaWebServer\bin" And
                        AssemblyFolder <> "E:\devuser\GartaNia\Client\bin" And
                        AssemblyFolder <> "E:\devuser\GartaNia\GartaNiaSigning\SigningService\bin\Debug" And
                        Not AssemblyFolder.Contains("E:\Services") AndAlso
                       Not (Settings.SharedProvider Is Nothing) Then

                        LogException.Log(Settings.SharedProvider,
                                         string.Format("100351 LogException.TellMe - PathOnly: {0}", AssemblyFolder),
                                         ExceptionType.Client, False)
                    End If
                End If

                Dim FullName As String = ""
                FullName = Path.Combine(AssemblyFolder, "tellme.txt")

                If System.IO.File.Exists(FullName) Then
                    Dim Info As FileInfo = New FileInfo(FullName)
                    If Info IsNot Nothing AndAlso Info.Length > 2 * 1024 * 1024 Then
                        System.IO.File.WriteAllText(FullName,
                                          string.Format("{0}: {1}", Date.Now.ToString(), message + ControlChars.CrLf))
                    Else
                        System.IO.File.AppendAllText(FullName,
                                           string.Format("{0}: {1}", Date.Now.ToString(), message + ControlChars.CrLf))
                    End If
                End If
            Catch ex As Exception

            End Try
        End Sub

    End Class

End Namespace
