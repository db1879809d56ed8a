' Represents one license record for an installation: its expiry and subscription dates, a note,
' instance settings, add-in switches and two child lists. The child lists hold license modules and
' license languages, are loaded from the provider on first access and are cached in private
' fields. Loading, saving, deleting and in-use checks are handed to the provider's License member,
' while PackXml writes both child lists under a parent XML element, modules first and then
' languages. Shared helpers clamp and test dates against the fixed MIN_DATE and MAX_DATE bounds.
' The debug section builds a full XML license from the stored one, adds obligatory modules that
' are missing, and produces a text report and an SQL rename script from the license type names.
Imports System.Text
Imports LicenseType = GartaNia.Fundamentals.Model.License.LicenseType

Namespace Model.LicenseManager

    Public Class License

        Inherits GartaNiaObject

#Region "Constants"

        ''' <summary>
        ''' UNKNOWN_ID is the only id for which the child-list getters skip loading, while InUse and
        ''' ExistsAllowedModules treat any id of zero or below as unsaved.
        ''' </summary>
        Public Const UNKNOWN_ID As Integer = -1
        Public Const UNKNOWN_NUMBER As Integer = 0

#End Region ' Constants

#Region " Variables "

#Region " Column variables "

        ''' <summary>
        ''' Starts at 0, not UNKNOWN_ID, because no constructor assigns it, so a newly created
        ''' License passes the UNKNOWN_ID check in the child-list getters.
        ''' </summary>
        Private _LicenseId As Integer
        Private _InstallationId As Integer
        Private _Note As String
        Private _Expire As Date
        Private _Active As Boolean
        Public Const CreatedByMaxLength As Integer = 50
        Private _CreatedBy As String
        Private _Created As DateTime
        Private _SubscriptionEndDate As Date
        ''' <summary>
        ''' Default values for a new license; Clone copies each of these onto the copy.
        ''' </summary>
        Private _DemoLicense As Integer = 0
        Private _Instance As String = "GartaNia"
        Private _GartaNiaServerURL As String = "http://gartaniaws/service.asmx"
        Private _UseOutlookAddin As Boolean = False
        Private _UseWordAddin As Boolean = False
        Private _UseExcelAddin As Boolean = False
        Private _UsePowerPointAddin As Boolean = False
        Private _UseVisioAddin As Boolean = False
        Private _UseProjectAddin As Boolean = False

#End Region

#Region " Object variables "

        ''' <summary>
        ''' Cached child lists that stay Nothing until the first getter call with a known LicenseId,
        ''' and are then filled from the provider.
        ''' </summary>
        Private _LicenseModules As GartaNiaObjectList(Of LicenseModule)
        Private _LicenseLanguages As GartaNiaObjectList(Of LicenseLanguage)

#End Region

#Region " Hardcoded variables "
        ''' <summary>
        ''' Inclusive bounds used by the date helpers below; CorrectDateToDBDate moves any date
        ''' outside them onto the nearest bound.
        ''' </summary>
        Public Shared ReadOnly MIN_DATE As Date = #1/2/2000#
        Public Shared ReadOnly MAX_DATE As Date = #12/30/9998 23:59:59#

        ''' <summary>
        ''' Window in whole days: a date counts as near a bound when its day distance from it is
        ''' below 3, that is 0, 1 or 2 days.
        ''' </summary>
        Private Const MAX_COUNT_DAYS_FOR_DATE_LIKE_EXTREM As Integer = 3
        ''' <summary>
        ''' Backing field for the lazily built DebugLicenseObligatoryModules list, shared by all
        ''' instances.
        ''' </summary>
        Private Shared _DebugLicenseObligatoryModules As List(Of LicenseType)
#End Region

#End Region

#Region " Constructors "

        ''' <summary>
        ''' Friend, so outside code gets instances through Create or the provider loaders.
        ''' </summary>
        Friend Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

#End Region

#Region " Properties "

#Region " Column properties "

        Public Property LicenseId() As Integer
            Get
                Return _LicenseId
            End Get
            Set(ByVal Value As Integer)
                _LicenseId = Value
            End Set
        End Property

        Public Property InstallationId() As Integer
            Get
                Return _InstallationId
            End Get
            Set(ByVal Value As Integer)
                _InstallationId = Value
            End Set
        End Property

        Public Property Note() As String
            Get
                Return _Note
            End Get
            Set(ByVal Value As String)
                _Note = Value
            End Set
        End Property

        Public ReadOnly Property NoteForDisplay As String
            Get
                ' A null or empty note yields an empty string rather than Nothing, and only the
                ' CRLF pair is replaced, so a lone LF or CR stays in the result.
                If String.IsNullOrEmpty(_Note) Then
                    Return String.Empty
                Else
                    Return _Note.Replace(vbCrLf, " ") ' Replace 'enter' with space to compress
                End If
            End Get
        End Property

        Public Property Expire() As Date
            Get
                Return _Expire
            End Get
            Set(ByVal Value As Date)
                ' Only the date part is kept, so setting 5 March 10:30 stores 5 March 00:00;
                ' SubscriptionEndDate does the same.
                _Expire = Value.Date
            End Set
        End Property

        Public Property Active() As Boolean
            Get
                Return _Active
            End Get
            Set(ByVal Value As Boolean)
                _Active = Value
            End Set
        End Property

        Public Property CreatedBy() As String
            Get
                Return _CreatedBy
            End Get
            Set(ByVal Value As String)
                _CreatedBy = Value
            End Set
        End Property

        Public Property Created() As DateTime
            Get
                Return _Created
            End Get
            Set(ByVal Value As DateTime)
                _Created = Value
            End Set
        End Property

        ''' <summary>
        ''' Local-time view of Created: the getter converts the stored value to local time, and the
        ''' setter converts to UTC before storing it.
        ''' </summary>
        Public Property Created_LocalTime As Date
            Get
                Return Created.ToLocalTime()
            End Get
            Set(ByVal value As Date)
                Created = value.ToUniversalTime
            End Set
        End Property

        Public Property SubscriptionEndDate As Date
            Get
                Return _SubscriptionEndDate
            End Get
            Set(ByVal value As Date)
                _SubscriptionEndDate = value.Date
            End Set
        End Property

        Public Property DemoLicense() As Integer
            Get
                Return _DemoLicense
            End Get
            Set(ByVal Value As Integer)
                _DemoLicense = Value
            End Set
        End Property

#End Region

#Region " Object properties "

        ''' <summary>
        ''' Loads the module list once per instance; after that the cached list is returned even if
        ''' the database changes, and Reload does not clear it.
        ''' </summary>
        Public ReadOnly Property LicenseModules() As GartaNiaObjectList(Of LicenseModule)
            Get
                If LicenseId <> UNKNOWN_ID AndAlso _LicenseModules Is Nothing Then
                    _LicenseModules = LicenseModule.LoadByLicenseId(Me.Provider, LicenseId)

                    'Detach product modules
                    If Not (_LicenseModules Is Nothing) AndAlso _LicenseModules.Count > 0 Then
                        ' Walks from the end so RemoveAt does not shift entries still to be
                        ' visited; Exit For stops after the first cost-benefit module found, so at
                        ' most one module is removed per load.
                        For i As Integer = _LicenseModules.Count - 1 To 0 Step -1
                            With _LicenseModules(i)
                                If .ModuleId = LicenseType.CostBenefitAccounting Or
                                   .ModuleId = LicenseType.CostBenefitSharing Then
                                    _LicenseModules.RemoveAt(i)
                                    Exit For
                                End If

                            End With
                        Next

                    End If

                End If

                Return _LicenseModules

            End Get

        End Property

        ''' <summary>
        ''' Unlike LicenseModules, an empty cached list counts as not loaded, so a license with no
        ''' languages asks the provider again on every access.
        ''' </summary>
        Public ReadOnly Property LicenseLanguages() As GartaNiaObjectList(Of LicenseLanguage)
            Get
                If Me.LicenseId <> UNKNOWN_ID Then
                    If (_LicenseLanguages Is Nothing) OrElse (_LicenseLanguages.Count = 0) Then
                        _LicenseLanguages = LicenseLanguage.LoadByLicenseId(Me.Provider, Me.LicenseId)
                    End If
                End If
                Return _LicenseLanguages
            End Get
        End Property

        Public Function LanguageExists(ByVal language As Fundamentals.Enums.Languages) As Boolean

            ' If no language then it's not exists as obviously
            If LicenseLanguages Is Nothing OrElse LicenseLanguages.Count = 0 Then
                Return False
            End If

            For Each lang As LicenseLanguage In LicenseLanguages
                If lang.Language = language Then
                    Return True
                End If
            Next

            Return False

        End Function

        Public Function GetLicenseModuleByModuleId(moduleId As Integer) As LicenseModule

            ' Ids of zero or less throw before the list is touched.
            If (moduleId <= 0) Then
                Throw New ArgumentOutOfRangeException("moduleId", "This argument cannot be less or equal zero")
            End If

            ' If license is empty then no module is in license
            If LicenseModules Is Nothing OrElse LicenseModules.Count = 0 Then Return Nothing

            ' Returns the first module whose ModuleId matches, or Nothing; because the getter
            ' drops one cost-benefit module on load, searching for that id can return Nothing even
            ' when the stored license holds it.
            For Each module1 As LicenseModule In LicenseModules
                If (module1.ModuleId = moduleId) Then Return module1
            Next

            Return Nothing

        End Function

        Public Property Instance As String
            Get
                Return _Instance
            End Get
            Set(value As String)
                _Instance = value
            End Set
        End Property

        Public Property GartaNiaServerURL As String
            Get
                Return _GartaNiaServerURL
            End Get
            Set(value As String)
                _GartaNiaServerURL = value
            End Set
        End Property

        Public Property UseOutlookAddin As Boolean
            Get
                Return _UseOutlookAddin
            End Get
            Set(value As Boolean)
                _UseOutlookAddin = value
            End Set
        End Property

        Public Property UseWordAddin As Boolean
            Get
                Return _UseWordAddin
            End Get
            Set(value As Boolean)
                _UseWordAddin = value
            End Set
        End Property

        Public Property UseExcelAddin As Boolean
            Get
                Return _UseExcelAddin
            End Get
            Set(value As Boolean)
                _UseExcelAddin = value
            End Set
        End Property

        Public Property UsePowerPointAddin As Boolean
            Get
                Return _UsePowerPointAddin
            End Get
            Set(value As Boolean)
                _UsePowerPointAddin = value
            End Set
        End Property

        Public Property UseVisioAddin As Boolean
            Get
                Return _UseVisioAddin
            End Get
            Set(value As Boolean)
                _UseVisioAddin = value
            End Set
        End Property

        Public Property UseProjectAddin As Boolean
            Get
                Return _UseProjectAddin
            End Get
            Set(value As Boolean)
                _UseProjectAddin = value
            End Set
        End Property

#End Region

#End Region

#Region " Methods "

#Region "XML"

        ''' <summary>
        ''' Both container elements are appended even when a list is empty or Nothing, so the output
        ''' always has a modules element and a licenseLanguages element in that order, and each
        ''' child packs itself.
        ''' </summary>
        Public Sub PackXml(ByVal parentElement As System.Xml.XmlElement)

            Dim element As System.Xml.XmlElement

            'Write modules
            element = parentElement.OwnerDocument.CreateElement("modules")
            parentElement.AppendChild(element)

            If Not (Me.LicenseModules Is Nothing) AndAlso Me.LicenseModules.Count > 0 Then
                For Each licModule As LicenseModule In Me.LicenseModules
                    licModule.PackXml(element)
                Next
            End If

            'Write languages
            element = parentElement.OwnerDocument.CreateElement("licenseLanguages")
            parentElement.AppendChild(element)

            If Not (Me.LicenseLanguages Is Nothing) AndAlso Me.LicenseLanguages.Count > 0 Then
                For Each l As LicenseLanguage In Me.LicenseLanguages
                    l.PackXml(element)
                Next
            End If


        End Sub

#End Region

#Region " Shared "

        ''' <summary>
        ''' Each shared loader checks provider first and then hands the call to provider.License;
        ''' the id is passed on without a check.
        ''' </summary>
        Public Shared Function LoadById(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal licenseId As Integer) As License

            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.License.LoadById(licenseId)
        End Function

        Public Shared Function LoadByInstallationId(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal installationId As Integer) As GartaNiaObjectList(Of License)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.License.LoadByInstallationId(installationId)
        End Function

#End Region

#Region " Save "

        Public Function Save() As Integer
            ' Returns whatever integer provider.License.Save yields for this object.
            Return Me.Provider.License.Save(Me)
        End Function

#End Region

#Region " Delete "

        Public Sub Delete()
            ' Deletes by the current LicenseId, with no check for an unsaved id.
            Me.Provider.License.Delete(Me.LicenseId)
        End Sub

        Public Shared Sub Delete(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal licenseId As Integer)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            provider.License.Delete(licenseId)
        End Sub

#End Region

#Region " InUse "

        Public Function InUse() As Boolean
            ' An id of zero or below counts as never saved and answers False without asking the
            ' provider.
            If Me.LicenseId <= 0 Then Return False

            Return Me.Provider.License.InUse(Me.LicenseId)
        End Function

        Public Function ExistsAllowedModules() As Boolean
            If Me.LicenseId <= 0 Then Return False

            Return Me.Provider.License.ExistsAllowedModules(Me.LicenseId)
        End Function

        ''' <summary>
        ''' Unlike the instance version, this does not return early for an id of zero or less.
        ''' </summary>
        Public Shared Function ExistsAllowedModules(provider As GartaNia.Fundamentals.Model.Provider, licenseId As Integer) As Boolean
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.License.ExistsAllowedModules(licenseId)
        End Function

#End Region

#Region " Reload "

        ''' <summary>
        ''' Empty body, so reloading leaves the cached module and language lists and all field
        ''' values as they are.
        ''' </summary>
        Public Overrides Sub Reload()
        End Sub

#End Region

#Region " Create "

        Public Shared Function Create(ByVal provider As GartaNia.Fundamentals.Model.Provider) As License
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return New License(provider)
        End Function

#End Region

#Region " Clone "

        ''' <summary>
        ''' Copies the plain settings and copies each module and language through their own Clone
        ''' with -1 as the new license id; LicenseId, Active, Created and CreatedBy are not copied.
        ''' </summary>
        Public Function Clone() As License

            Dim newLicense As License = Create(Me.Provider)

            With newLicense

                .InstallationId = Me.InstallationId
                .Note = Me.Note
                .Expire = Me.Expire
                .SubscriptionEndDate = Me.SubscriptionEndDate
                .DemoLicense = Me.DemoLicense

                .Instance = Me.Instance
                .GartaNiaServerURL = Me.GartaNiaServerURL
                .UseOutlookAddin = Me.UseOutlookAddin
                .UseWordAddin = Me.UseWordAddin
                .UseExcelAddin = Me.UseExcelAddin
                .UsePowerPointAddin = Me.UsePowerPointAddin
                .UseVisioAddin = Me.UseVisioAddin
                .UseProjectAddin = Me.UseProjectAddin

                If Not (Me.LicenseModules Is Nothing) AndAlso Me.LicenseModules.Count > 0 Then
                    For Each m As LicenseModule In Me.LicenseModules
                        Dim newModule As LicenseModule = m.Clone(-1)
                        ' Adding goes through the copy's LicenseModules getter, which with
                        ' LicenseId 0 asks the provider for that id's list and appends the clones
                        ' to what it returns; languages follow the same path.
                        .LicenseModules.Add(newModule)
                    Next
                End If

                If Not (Me.LicenseLanguages Is Nothing) AndAlso Me.LicenseLanguages.Count > 0 Then
                    For Each l As LicenseLanguage In Me.LicenseLanguages
                        Dim licLanguage As LicenseLanguage = l.Clone(-1)
                        .LicenseLanguages.Add(licLanguage)
                    Next
                End If

            End With
            Return newLicense

        End Function

#End Region

#Region " DB date functions "

        ''' <summary>
        ''' True when value is on or after MIN_DATE, or strictly after it when includeMinDate is
        ''' False; for value = MIN_DATE the difference is 0, which passes with the default and fails
        ''' with False.
        ''' </summary>
        Public Shared Function IsCorrectDBDate(value As Date, Optional includeMinDate As Boolean = True) As Boolean
            Dim diff As New TimeSpan()
            diff = value.Subtract(MIN_DATE)

            If includeMinDate Then
                If (diff.TotalMilliseconds < 0) Then Return False
            ElseIf (diff.TotalMilliseconds <= 0) Then
                Return False
            End If
            If value > Date.MaxValue Then
                Return False
            Else
                Return True
            End If
        End Function

        ''' <summary>
        ''' Clamps to the bounds: 1 Jan 1990 returns MIN_DATE (2 Jan 2000), 31 Dec 9998 returns
        ''' MAX_DATE, and any date in between comes back unchanged, time of day included.
        ''' </summary>
        Public Shared Function CorrectDateToDBDate(value As Date) As Date
            Dim diff As New TimeSpan()
            diff = value.Subtract(MIN_DATE)

            'Check to min value
            If (diff.TotalMilliseconds < 0) Then
                Return MIN_DATE
            End If

            'Check to max value
            diff = MAX_DATE.Subtract(value)
            If (diff.TotalMilliseconds < 0) Then
                Return MAX_DATE
            Else
                Return value
            End If
        End Function

        ''' <summary>
        ''' Return true if input value is correct date value (DateTime)
        ''' </summary>
        ''' <param name="value"></param>
        ''' <param name="includeMinDate"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function CheckLicenseModuleDate(value As String, includeMinDate As Boolean) As Boolean
            Dim dt As Date

            ' Date.TryParse uses the current culture, so the same text can parse differently on
            ' different machines; unparseable text returns False, and a parsed date is checked
            ' only against MIN_DATE.
            If Date.TryParse(value, dt) = False Then Return False

            Dim diff As New TimeSpan()
            diff = dt.Subtract(MIN_DATE)

            If includeMinDate Then
                Return (diff.TotalMilliseconds >= 0)
            Else
                Return (diff.TotalMilliseconds > 0)
            End If
        End Function

        ''' <summary>
        ''' Non-count modules always get 0, while count modules keep positive values and have zero
        ''' or negatives raised to 0, e.g. (-5, True) gives 0 and (7, True) gives 7.
        ''' </summary>
        Public Shared Function CorrectInteger(value As Integer, isCountModule As Boolean) As Integer
            If isCountModule Then
                If value <= 0 Then
                    Return 0
                Else
                    Return value
                End If

            Else
                Return 0
            End If
        End Function

        ''' <summary>
        ''' Return True if date is near MIN_DATE or MAX_DATE
        ''' </summary>
        ''' <param name="dt"></param>
        ''' <returns></returns>
        Public Shared Function IsDateNearExtremDate(dt As Date) As Boolean
            'Check to min value
            If Math.Abs(dt.Subtract(MIN_DATE).Days) < MAX_COUNT_DAYS_FOR_DATE_LIKE_EXTREM Then Return True

            'Check to max value
            If Math.Abs(dt.Subtract(MAX_DATE).Days) < MAX_COUNT_DAYS_FOR_DATE_LIKE_EXTREM Then Return True

            ' Reached when the date is 3 or more whole days from both bounds; TimeSpan.Days
            ' truncates toward zero, so 4 Jan 2000 18:00 (2.75 days after MIN_DATE) counts as near
            ' and 5 Jan 2000 00:00 does not.
            Return False
        End Function

        ''' <summary>
        ''' No absolute value here, so every date before MIN_DATE gives negative days and counts, as
        ''' does any date less than 3 days after it.
        ''' </summary>
        Public Shared Function IsDateNearOrLessMinDate(dt As Date) As Boolean
            'Check to min value
            If dt.Subtract(MIN_DATE).Days < MAX_COUNT_DAYS_FOR_DATE_LIKE_EXTREM Then Return True

            Return False
        End Function

        ''' <summary>
        ''' With the absolute value, dates up to 2 days 23:59:59 on either side of MAX_DATE count,
        ''' e.g. 28 Dec 9998 00:00 returns True, while dates far below MAX_DATE return False.
        ''' </summary>
        Public Shared Function IsDateNearOrLessMaxDate(dt As Date) As Boolean
            'Check to max value
            If Math.Abs(dt.Subtract(MAX_DATE).Days) < MAX_COUNT_DAYS_FOR_DATE_LIKE_EXTREM Then Return True

            Return False
        End Function

#End Region

#Region "Debug Method"

        ''' <summary>
        ''' Return test license information
        ''' </summary>
        ''' <param name="parentElement"></param>
        ''' <remarks></remarks>
        Public Sub DebugPackXmlForFullLicense(parentElement As System.Xml.XmlElement, ByRef countUsers As Integer,
                                              ByRef listNotIncludedModules As String, ByRef countNotIncludedModules As Integer)

            ' Writes the stored modules plus generated ones for obligatory types that are missing,
            ' and reports missing non-obligatory types through the ByRef outputs; the list text
            ' and counter are reset first, but countUsers is only written when a NumberUsers
            ' module exists.
            Dim element As System.Xml.XmlElement

            'Write modules
            element = parentElement.OwnerDocument.CreateElement("modules")
            parentElement.AppendChild(element)

            'Get next variable from user license
            ' But if license type not in user license then create this license with default place
            Dim listNotIncludedLicensesTypes As New List(Of LicenseType)
            listNotIncludedModules = String.Empty
            countNotIncludedModules = 0

            'Set default values
            Dim count As Integer = 100
            Dim createdDate As Date = Date.Now
            Dim createdByName As String = String.Empty
            Dim expireDate As Date = MAX_DATE

            'Load module information
            For Each licType As LicenseType In [Enum].GetValues(GetType(LicenseType))
                ' Ignore and the two cost-benefit types are skipped, matching the cost-benefit
                ' module removed by the LicenseModules getter.
                If licType = LicenseType.Ignore Or licType = LicenseType.CostBenefitAccounting Or
                    licType = LicenseType.CostBenefitSharing Then Continue For

                ' Linear search of the loaded modules for the first one whose ModuleId equals this
                ' type's value.
                Dim licModule As LicenseModule = (From item In Me.LicenseModules Where item.ModuleId = CType(licType, Integer)).
                    ToArray().FirstOrDefault()

                'Set licType values to next void licType if license module not exists
                If licType = LicenseType.NumberUsers AndAlso licModule IsNot Nothing Then
                    count = licModule.Count
                    createdDate = licModule.Created
                    createdByName = licModule.CreatedBy
                    expireDate = licModule.Expire
                    countUsers = licModule.Count
                End If

                ' Only obligatory types are generated; count-type modules also get the count
                ' carried from NumberUsers, 100 by default.
                If licModule Is Nothing AndAlso DebugLicenseObligatoryModules.Contains(licType) Then
                    licModule = New LicenseModule(Me.Provider)
                    licModule.ModuleId = licType
                    licModule.Created = createdDate
                    licModule.CreatedBy = createdByName
                    licModule.Expire = expireDate
                    Dim typeCountModule As [Module].TypeCountModule = [Module].GetTypeCountModule(licType)
                    If typeCountModule = [Module].TypeCountModule.IsCountModule Then
                        licModule.IsCountModule = True
                        licModule.Count = count
                    End If
                End If

                ' Modules are written in enum value order, whether stored or generated.
                If Not (licModule Is Nothing) Then
                    licModule.PackXml(element)
                Else
                    'Add license type to not included module license types if not exists
                    If Not DebugLicenseObligatoryModules.Contains(licType) Then
                        listNotIncludedLicensesTypes.Add(licType)
                        countNotIncludedModules = countNotIncludedModules + 1
                    End If

                End If

            Next

            'Write languages
            element = parentElement.OwnerDocument.CreateElement("licenseLanguages")
            parentElement.AppendChild(element)

            For Each l As LicenseLanguage In Me.LicenseLanguages
                l.PackXml(element)
            Next

            'Save not included license types
            If listNotIncludedLicensesTypes IsNot Nothing AndAlso listNotIncludedLicensesTypes.Count > 0 Then
                ' At most four names are listed; with six missing types the text holds four names
                ' followed by "and other 2".
                Dim showCountLicTypes As Integer = Math.Min(4, listNotIncludedLicensesTypes.Count)
                Dim sb As New StringBuilder()

                sb.AppendLine("Next modules don't included to license")

                For i As Integer = 0 To showCountLicTypes - 1 Step 1
                    Dim licTypeName As String = Model.License.License.GetLicenseTypeName(listNotIncludedLicensesTypes(i), True)

                    sb.AppendLine(licTypeName)
                Next

                If showCountLicTypes < listNotIncludedLicensesTypes.Count Then
                    sb.AppendLine(String.Format("and other {0}", listNotIncludedLicensesTypes.Count - showCountLicTypes))
                End If

                sb.AppendLine("In order to add this modules to debug license, please edit real license")

                listNotIncludedModules = sb.ToString()
            End If

        End Sub

        ''' <summary>
        ''' Built on first access and shared for the whole process; holds the four types the debug
        ''' license always contains.
        ''' </summary>
        Private Shared ReadOnly Property DebugLicenseObligatoryModules As List(Of LicenseType)
            Get
                If _DebugLicenseObligatoryModules Is Nothing Then
                    _DebugLicenseObligatoryModules = New List(Of LicenseType)
                    _DebugLicenseObligatoryModules.Add(LicenseType.NumberUsers)
                    _DebugLicenseObligatoryModules.Add(LicenseType.DebugMode)
                    _DebugLicenseObligatoryModules.Add(LicenseType.Cabinet)
                    _DebugLicenseObligatoryModules.Add(LicenseType.CostBenefitAnalysis)
                End If

                Return _DebugLicenseObligatoryModules
            End Get
        End Property

        ''' <summary>
        ''' Returns text and runs nothing: first one UPDATE statement per LicenseType that writes
        ''' its display name into both Name and Description, then a check section per type.
        ''' </summary>
        Public Shared Function DebugGetScriptForRenamimgModules() As String
            'Rename module names and descriptions
            'Set new names by LicenseType

            Dim sb As New StringBuilder()

            For Each licType As LicenseType In [Enum].GetValues(GetType(LicenseType))
                Dim name As String = Model.License.License.GetLicenseTypeName(licType, True)

                sb.AppendLine("UPDATE gartania.tblModule ")
                sb.AppendLine(String.Format("SET [Name] = '{0}', [Description] = '{0}' ", name))
                sb.AppendLine(String.Format("WHERE ID = {0} ", CInt(licType)))
                sb.AppendLine()
            Next


            For Each licType As LicenseType In [Enum].GetValues(GetType(LicenseType))
                ' D2 pads the numeric value to two digits, so a member with value 7 yields
                ' "@Module_07_" followed by the member name.
                Dim varName As String = "@Module_" & CType(licType, Integer).ToString("D2") & "_" & licType.ToString()
                sb.AppendLine(varName)

                Dim newName As String = Model.License.License.GetLicenseTypeName(licType, True)
                Dim newName2 As String = Model.License.License.GetLicenseTypeName(licType, False)
                ' The "NOT IN USE - " prefix is removed from the second variant so that only the
                ' remaining text is compared.
                If newName2.StartsWith("NOT IN USE - ") Then newName2 = newName2.Substring("NOT IN USE - ".Length)

                ' Lines framed with exclamation marks flag a mismatch between the two name
                ' variants, the two description variants, or the name and description, or trailing
                ' whitespace in any of them.
                If newName.Trim() <> newName2.Trim() Then
                    sb.AppendLine("!!!!!!!!LicName <> LicName2!!!!!!")
                    sb.AppendLine(newName)
                    sb.AppendLine(newName2)
                End If

                Dim newDescr As String = Model.License.License.GetLicenseTypeDescription(licType, True)
                Dim newDescr2 As String = Model.License.License.GetLicenseTypeDescription(licType, False)
                If newDescr2.StartsWith("NOT IN USE - ") Then newDescr2 = newDescr2.Substring("NOT IN USE - ".Length)

                If newDescr.Trim() <> newDescr2.Trim() Then
                    sb.AppendLine("!!!!!!!!LicDescr <> LicDescr2!!!!!!")
                    sb.AppendLine(newDescr)
                    sb.AppendLine(newDescr2)
                End If

                If newName.Trim() <> newDescr.Trim() Then
                    sb.AppendLine("!!!!!!!LicName <> LicDescr!!!!!!!")
                    sb.AppendLine(newName)
                    sb.AppendLine(newDescr)
                End If

                If newName.TrimEnd() <> newName OrElse newName2.TrimEnd() <> newName2 OrElse
                    newDescr.TrimEnd() <> newDescr OrElse newDescr2.TrimEnd() <> newDescr2 Then
                    sb.AppendLine("!!!!!!!Trim!!!!!!!")
                End If

                sb.AppendLine(newName)
                sb.AppendLine()
            Next


            Return sb.ToString()
        End Function

#End Region

#End Region

    End Class

End Namespace
