' Implements the database-backed provider, which can only be built once
' ApplicationContext.CurrentDatabase holds a connection string; each instance copies that string
' and then exposes it with Encrypt added and, on request, a longer Connection Timeout. Nearly
' every other property builds one handler object the first time it is read, passing this provider
' in, and keeps it for the instance's life; a few getters throw instead. A Shared user-information
' dictionary is filled on a background CacheEngine thread, which raises LoadAll once and
' LoadChanged on each later pass; Shared handlers here do the loading through the provider the
' engine was created with. Setting UserInformationCacheTimeOut to a positive value is what creates
' and starts that engine. The nested GartaNiaDb and StoredProcedureWrapperBase classes give typed
' reads with fallbacks over a SqlDataReader.
Imports Microsoft.Data.SqlClient
Imports System.Security.Principal
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Providers
Imports GartaNia.Fundamentals.Model.Providers.Database
Imports GartaNia.Fundamentals.Model.Providers.Database.MetaForms
Imports GartaNia.Fundamentals.Model.Providers.Database.Indexing
Imports GartaNia.Fundamentals.Model.Providers.Database.MicrosoftOfficeProperty
Imports GartaNia.Fundamentals.Model.Providers.Database.Email
Imports GartaNia.Fundamentals.Model.Providers.Database.Taxonomy
Imports GartaNia.Fundamentals.Model.Providers.Database.Localization
Imports GartaNia.Fundamentals.Model.Providers.Database.Menu
Imports GartaNia.Fundamentals.Model.Providers.Database.MailList
Imports GartaNia.Fundamentals.Model.Providers.Database.Archiving
Imports GartaNia.Fundamentals.Model.Providers.Database.LicenseManager
Imports GartaNia.Fundamentals.Model.Providers.Database.DocumentsAndFiles
Imports GartaNia.Fundamentals.Model.Providers.Database.Shortcut
Imports GartaNia.Fundamentals.Model.Providers.Database.CopyCutPaste
Imports GartaNia.Fundamentals.Model.Providers.Database.Favourites
Imports GartaNia.Fundamentals.Model.Providers.Database.Integration
Imports GartaNia.Fundamentals.Model.Providers.Database.Web
Imports GartaNia.Fundamentals.Model.Providers.Database.Explorers
Imports GartaNia.Fundamentals.Model.Providers.Database.LetterMailing
Imports GartaNia.Fundamentals.Model.Providers.Database.Users
Imports GartaNia.Fundamentals.Model.Providers.Database.PerfomanceTest
Imports GartaNia.Fundamentals.Model.Providers.Database.DatabaseConnection
Imports GartaNia.Fundamentals.Model.Providers.Database.Alert
Imports GartaNia.Fundamentals.Model.Providers.Database.Activity
Imports GartaNia.Fundamentals.Model.Providers.Database.Agenda
Imports GartaNia.Fundamentals.Model.Providers.Database.RecycleBin
Imports GartaNia.Fundamentals.Model.Providers.Database.Signing
Imports GartaNia.Fundamentals.Model.Providers.Database.API
Imports GartaNia.Fundamentals.Model.Providers.Database.WebHook
Imports GartaNia.Fundamentals.Model.Providers.Database.OneDrive
Namespace Model.Providers.Database
    ''' <summary>
    ''' Database-backed provider. Each handler is created on first use and kept for this instance's
    ''' lifetime. The user-information cache and its refresh thread are Shared by all instances.
    ''' </summary>
    Public NotInheritable Class Provider
        Inherits Model.Provider

#Region "Constructors"
        ''' <summary>
        ''' Creates a provider without a user. The database context must already be set (see the
        ''' constructor).
        ''' </summary>
        Public Shared Function Create(ByVal identity As IIdentity, Optional ByVal isAdmin As Boolean = False) As Provider
            ' The named arguments bind to the identity/isAdmin constructor. No user is passed, so
            ' there is nothing to link back with SetProvider as the other overload does. The
            ' ApplicationException from the constructor reaches the caller unchanged.
            Return New Provider(identity:=identity, isAdmin:=isAdmin)
        End Function

        ''' <summary>
        ''' The user is linked back to the new provider through SetProvider, so user must not be
        ''' Nothing.
        ''' </summary>
        Public Shared Function Create(ByVal identity As IIdentity, ByVal user As Model.Users.User, ByVal userName As String, ByVal password As String) As Provider
            ' The provider is built first, so the ApplicationContext check runs before the user is
            ' touched. If that check throws, the user is never linked and no provider is returned.
            ' userName and password go to the base constructor exactly as given.
            Dim aProvider As New Provider(identity:=identity, user:=user, userName:=userName, password:=password)
            ' Linking happens only after construction has succeeded. A Nothing user reaches this
            ' call and raises NullReferenceException, and the provider built on the line above is
            ' then discarded.
            user.SetProvider(aProvider)
            ' The caller gets the same instance that was just passed to SetProvider.
            Return aProvider
        End Function

        ''' <summary>
        ''' Requires ApplicationContext.CurrentDatabase with a non-empty connection string;
        ''' otherwise it throws ApplicationException before any state is set. The connection string
        ''' is copied once here, so later changes to the context do not reach this instance.
        ''' </summary>
        Private Sub New(ByVal identity As IIdentity, Optional ByVal isAdmin As Boolean = False)
            ' VB requires the base constructor call to come first, so the base class is
            ' initialised with isAdmin even when the context check below then throws.
            MyBase.New(isAdmin)
            ' The flag is also stored in the inherited _IsAdmin field. The user-based constructor
            ' below neither sets this field nor passes an isAdmin value, so for instances made
            ' that way the field holds whatever the base class gives it.
            Me._IsAdmin = isAdmin
            ' OrElse short-circuits, so ConnectionString is read only when CurrentDatabase exists.
            ' A string made only of spaces is not empty and passes this check.
            If ApplicationContext.CurrentDatabase Is Nothing OrElse String.IsNullOrEmpty(ApplicationContext.CurrentDatabase.ConnectionString) Then
                ' Thrown before _Identity, _IdentityName or _ConnectionString are assigned. The
                ' half-built object is never returned, so no caller can reach a provider without a
                ' connection string.
                Throw New ApplicationException("The current DatabaseApplicationContext has not been set. Always set the current ApplicationContext before using the GartaNia Model.")
            End If
            ' May be Nothing; the Identity property then returns Nothing as well.
            _Identity = identity
            ' IdentityName stays Nothing when no identity is given.
            If identity IsNot Nothing Then _IdentityName = identity.Name
            ' Read again from the context rather than kept from the check above. This copy is what
            ' ConnectionString, SchemaName and the cache engine's server-time connections all
            ' derive from.
            _ConnectionString = ApplicationContext.CurrentDatabase.ConnectionString
        End Sub

        ''' <summary>
        ''' Same precondition and connection-string capture as the other constructor. The user, user
        ''' name and password go to the base class.
        ''' </summary>
        Private Sub New(ByVal identity As IIdentity, ByVal user As Model.Users.User, ByVal userName As String, ByVal password As String)
            ' This overload takes no isAdmin value and passes none to the base class; only the
            ' user, the user name and the password go up.
            MyBase.New(user:=user, userName:=userName, password:=password)
            ' Same check as in the first constructor. A missing context, or a null or empty
            ' connection string, stops construction here, after the base class has already
            ' received the user.
            If ApplicationContext.CurrentDatabase Is Nothing OrElse String.IsNullOrEmpty(ApplicationContext.CurrentDatabase.ConnectionString) Then
                Throw New ApplicationException("The current DatabaseApplicationContext has not been set. Always set the current ApplicationContext before using the GartaNia Model.")
            End If
            ' Identity and user are independent: identity may be Nothing while a user is given,
            ' and the other way round.
            _Identity = identity
            ' IdentityName stays Nothing when identity is Nothing, as in the first constructor.
            If identity IsNot Nothing Then _IdentityName = identity.Name
            ' Captured once, as in the other constructor; no member of this class refreshes it
            ' later.
            _ConnectionString = ApplicationContext.CurrentDatabase.ConnectionString
        End Sub
#End Region

#Region "Sql Timeout"
        ''' <summary>
        ''' Read from settings on every access, not cached on the provider.
        ''' </summary>
        Public ReadOnly Property HeavySqlCommandTimeoutSeconds As Integer
            Get
                ' Delegates to the Shared settings accessor on every read, so a changed setting is
                ' seen on the next read. The provider neither validates nor converts the value.
                Return Model.Setting.Values.GetSettingTimeout_HeavySqlCommand
            End Get
        End Property

        ''' <summary>
        ''' Both values are in seconds: 600 s is 10 minutes and 3600 s is one hour. They are used as
        ''' Connection Timeout values by the connection-string properties below.
        ''' </summary>
        Public Const LongTimeOut As Integer = 600 'seconds
        ''' <summary>
        ''' As Const values these are copied into any calling assembly when it is compiled, so a
        ''' caller elsewhere keeps the old number until it is rebuilt.
        ''' </summary>
        Public Const VeryLongTimeOut As Integer = 3600 'seconds
#End Region

#Region "SchemaName"
        ''' <summary>
        ''' Prefix for database object names: "gartania." or an empty string. Callers prepend it
        ''' directly, e.g. SchemaName + objectName, so it already carries the dot when present.
        ''' </summary>
        Public ReadOnly Property SchemaName As String
            Get
                'New 07/01/2015 (only shows schema name if not gartania user)
                Dim cs = New SqlConnectionStringBuilder(Me.ConnectionString)
                ' The prefix is dropped only when the connection's User ID equals the fixed
                ' account name compared here, case-insensitively. With integrated security UserID
                ' is an empty string, so the prefix is returned.
                Dim usingDefaultDocunollerUser = cs.UserID.ToLower = "gartania"
                ' Worked cases: User ID=gartania or User ID=GARTANIA gives an empty prefix, and
                ' User ID=app gives "gartania.". SqlConnectionStringBuilder maps keyword synonyms,
                ' so "UID=gartania" also yields the empty prefix.
                Dim schema As String = If(usingDefaultDocunollerUser = False, "gartania.", "")
                ' A new builder parses ConnectionString on every read, so the result always
                ' follows the current string. A malformed connection string makes the builder
                ' throw ArgumentException before this point.
                Return schema
            End Get
        End Property
#End Region

#Region "ConnectionString"
        ''' <summary>
        ''' Assigned only in the constructors and never afterwards, and always to a non-empty
        ''' string, because both constructors throw before assigning otherwise. The public
        ''' ConnectionString is derived from it on each read.
        ''' </summary>
        Private _ConnectionString As String
        ''' <summary>
        ''' Every connection made by this provider goes through this getter. It is recomputed on
        ''' each read from the string captured in the constructor.
        ''' </summary>
        Public ReadOnly Property ConnectionString As String
            Get
                ' The match is an exact, case-sensitive substring. Only a string that contains
                ' this pair in this order and spelling is returned untouched.
                If _ConnectionString.Contains(";Encrypt=True;TrustServerCertificate=True") Then
                    ' Example: "Server=x;Encrypt=True;TrustServerCertificate=True" comes back as
                    ' it is. "Encrypt=True;TrustServerCertificate=True;Server=x" does not match,
                    ' because the pair is not preceded by ";", so it gets ";Encrypt=True"
                    ' appended.
                    Return _ConnectionString
                End If
                ' Example: "Server=x;Database=y;" becomes "Server=x;Database=y;Encrypt=True". A
                ' string that already sets Encrypt elsewhere gets a second Encrypt key here, and
                ' in connection strings the last occurrence of a keyword is the one used.
                Return _ConnectionString.TrimEnd(";"c) + ";Encrypt=True" ' To accomodate older connection strings
            End Get
        End Property

        ''' <summary>
        ''' Same connection string with Connection Timeout set to LongTimeOut (600 s). Connection
        ''' Timeout bounds opening the connection, not how long commands may run.
        ''' </summary>
        Public ReadOnly Property ConnectionStringWithDecupleTimeOut As String
            Get
                ' Built from ConnectionString, not from the raw field, so the Encrypt handling is
                ' already applied. Example: a captured "Server=x;Database=y" becomes
                ' "Server=x;Database=y;Encrypt=True;Connection Timeout=600".
                Return ConnectionStringSetSectionValue(sourceConnectionString:=ConnectionString, sectionName:="Connection Timeout", sectionValue:=LongTimeOut.ToString)
            End Get
        End Property

        ''' <summary>
        ''' Same connection string with Connection Timeout set to VeryLongTimeOut (3600 s). Only the
        ''' time to establish the connection is affected.
        ''' </summary>
        Public ReadOnly Property ConnectionStringWithVeryLongTimeOut As String
            Get
                ' An existing keyword is replaced in place. Example: "Server=x;Connection
                ' Timeout=15" first becomes "Server=x;Connection Timeout=15;Encrypt=True", then
                ' "Server=x;Connection Timeout=3600;Encrypt=True". Synonyms such as "Connect
                ' Timeout" do not match the name test, so they stay, and the keyword is appended
                ' after them.
                Return ConnectionStringSetSectionValue(sourceConnectionString:=ConnectionString, sectionName:="Connection Timeout", sectionValue:=VeryLongTimeOut.ToString)
            End Get
        End Property

        ''' <summary>
        ''' Sets one keyword of a connection string and keeps every other segment exactly as
        ''' written. Segments are split on ";" and the keyword is matched on the text before the
        ''' first "=", trimmed and case-insensitive. For example "Server=a;Encrypt=True" with
        ''' ("Connection Timeout", "600") gives "Server=a;Encrypt=True;Connection Timeout=600".
        ''' </summary>
        Public Shared Function ConnectionStringSetSectionValue(ByVal sourceConnectionString As String, ByVal sectionName As String, ByVal sectionValue As String) As String
            ' The result is rebuilt by hand, segment by segment, rather than through
            ' SqlConnectionStringBuilder, so segments that are not touched keep their spelling,
            ' spacing and order.
            Dim newConnectionString As New System.Text.StringBuilder
            Try
                ' An empty source gives one empty segment. "" therefore becomes ";" in the loop
                ' and ";Connection Timeout=600" once the keyword is appended, and the trim below
                ' leaves the leading ";" in place.
                Dim parts As String() = sourceConnectionString.Split(";")
                ' Despite its name, the flag tracks whichever sectionName was passed, not only
                ' Connection Timeout.
                Dim wroteConnectionTimeoutToNewConnectionString As Boolean = False
                ' Every segment is visited, including the empty ones produced by ";;" or a
                ' trailing ";", so their separators are rebuilt as well.
                For i As Integer = 0 To parts.Length - 1
                    Dim part As String = parts(i)
                    ' Only the name half is used. A non-matching segment is appended unchanged, so
                    ' an "=" inside its value survives.
                    Dim nameValue As String() = part.Split("=")
                    ' Split always returns at least one element, so index 0 exists even for an
                    ' empty segment or one with no "=".
                    Dim name As String = nameValue(0)
                    ' Every occurrence of the keyword is replaced, not just the first.
                    If name.Trim.ToLower = sectionName.ToLower Then
                        ' The name keeps its original spelling and spacing. " connection
                        ' timeout=15" becomes " connection timeout=600".
                        part = name + "=" + sectionValue
                        ' Everything after the name is replaced, including any further "=" parts.
                        ' "Connection Timeout=15=x" becomes "Connection Timeout=600".
                        newConnectionString.Append(part + ";")
                        ' Set on every match. With two matching segments both are rewritten, and
                        ' the keyword is still not appended a third time.
                        wroteConnectionTimeoutToNewConnectionString = True
                    Else
                        ' Empty segments from a trailing ";" are re-emitted as ";". For
                        ' "Server=a;Connection Timeout=15;" this gives "Server=a;Connection
                        ' Timeout=600;;" before the trim below.
                        newConnectionString.Append(part + ";")
                    End If
                Next
                ' When the keyword was absent it is appended last, with no ";" after it.
                If Not wroteConnectionTimeoutToNewConnectionString Then
                    ' Example: "Server=a" gives "Server=a;" from the loop and then
                    ' "Server=a;Connection Timeout=600" here.
                    newConnectionString.Append(sectionName + "=" + sectionValue)
                End If
            Catch ex As Exception
                ' On any exception, including a Nothing source or section name, the input is
                ' returned unchanged rather than a partial string.
                Return sourceConnectionString
            End Try
            ' Removes exactly one trailing ";". "...Timeout=600;;" becomes "...Timeout=600;", so a
            ' source that ended in ";" still ends in ";".
            If newConnectionString.ToString.EndsWith(";") Then
                ' Shortening Length by one drops the last character in place, without building a
                ' new string.
                newConnectionString.Length -= ";".Length
            End If
            ' After the trim, a source without a trailing ";" never gains one.
            ' "Server=a;Connection Timeout=15" comes out as "Server=a;Connection Timeout=600".
            Return newConnectionString.ToString
        End Function
#End Region

#Region "IdentityName"
        ''' <summary>
        ''' Holds the identity's Name as it was read during construction; it is not refreshed if the
        ''' identity later reports a different name.
        ''' </summary>
        Private _IdentityName As String
        Public ReadOnly Property IdentityName() As String
            Get
                ' Nothing when the provider was created without an identity.
                Return _IdentityName
            End Get
        End Property
#End Region

#Region "Identity"
        Private _Identity As IIdentity
        Public ReadOnly Property Identity() As IIdentity
            Get
                ' Returns the identity object given to the constructor, or Nothing.
                Return _Identity
            End Get
        End Property
#End Region

#Region "MetaForms"
#Region "OrganizationHierachy"
        ''' <summary>
        ''' Each handler below follows the same pattern. It is created on first access with this
        ''' provider, then the same instance is returned for the rest of the provider's life. The
        ''' field holds the database implementation while the property exposes the abstract provider
        ''' type.
        ''' </summary>
        Private _OrganizationHierachy As OrganizationHierachy
        ''' <summary>
        ''' The handler constructors below are called in three styles: Provider:=Me, provider:=Me
        ''' and a plain positional Me. VB matches named arguments without regard to case, so all
        ''' three pass this provider to the handler.
        ''' </summary>
        Public Overrides ReadOnly Property OrganizationHierachy() As Providers.OrganizationHierachy
            Get
                If _OrganizationHierachy Is Nothing Then
                    ' Passing Me ties the handler to this provider instance. Two providers never
                    ' share a handler object, even though both hold one of the same type.
                    _OrganizationHierachy = New OrganizationHierachy(Provider:=Me)
                End If
                Return _OrganizationHierachy
            End Get
        End Property
#End Region
#Region "Form"
        Private _MetaForms_Form As GartaNia.Fundamentals.Model.Providers.Database.MetaForms.Form
        ''' <summary>
        ''' The Database.MetaForms type is named in full for the field and the constructor, while
        ''' callers only ever see the Providers.MetaForms.Form base type.
        ''' </summary>
        Public Overrides ReadOnly Property MetaForms_Form() As Providers.MetaForms.Form
            Get
                If _MetaForms_Form Is Nothing Then
                    _MetaForms_Form = New GartaNia.Fundamentals.Model.Providers.Database.MetaForms.Form(Provider:=Me)
                End If
                Return _MetaForms_Form
            End Get
        End Property
#End Region
#Region "FormVersion"
        Private _MetaForms_FormVersion As GartaNia.Fundamentals.Model.Providers.Database.MetaForms.FormVersion
        ''' <summary>
        ''' Form and FormVersion are separate handlers with separate fields; reading one never
        ''' creates the other.
        ''' </summary>
        Public Overrides ReadOnly Property MetaForms_FormVersion() As Providers.MetaForms.FormVersion
            Get
                If _MetaForms_FormVersion Is Nothing Then
                    _MetaForms_FormVersion = New GartaNia.Fundamentals.Model.Providers.Database.MetaForms.FormVersion(Provider:=Me)
                End If
                Return _MetaForms_FormVersion
            End Get
        End Property
#End Region
#Region "Value"
        Private _MetaFields_Value As GartaNia.Fundamentals.Model.Providers.Database.MetaForms.Value
        ''' <summary>
        ''' The backing field is named _MetaFields_Value although the property is MetaForms_Value;
        ''' search for the field name when tracing where the handler lives.
        ''' </summary>
        Public Overrides ReadOnly Property MetaForms_Value() As Providers.MetaForms.Value
            Get
                If _MetaFields_Value Is Nothing Then
                    _MetaFields_Value = New GartaNia.Fundamentals.Model.Providers.Database.MetaForms.Value(Provider:=Me)
                End If
                Return _MetaFields_Value
            End Get
        End Property
#End Region
#Region "PropertySelection"
        Private _MetaForms_PropertySelection As GartaNia.Fundamentals.Model.Providers.Database.MetaForms.PropertySelection
        Public Overrides ReadOnly Property MetaForms_PropertySelection() As Providers.MetaForms.PropertySelection
            Get
                If _MetaForms_PropertySelection Is Nothing Then
                    _MetaForms_PropertySelection = New GartaNia.Fundamentals.Model.Providers.Database.MetaForms.PropertySelection(Provider:=Me)
                End If
                Return _MetaForms_PropertySelection
            End Get
        End Property
#End Region
#Region "Field"
        Private _MetaFields_Field As GartaNia.Fundamentals.Model.Providers.Database.MetaForms.Field
        ''' <summary>
        ''' This field also uses the _MetaFields_ prefix, unlike _MetaForms_Form and
        ''' _MetaForms_FormVersion above.
        ''' </summary>
        Public Overrides ReadOnly Property MetaForms_Field() As Providers.MetaForms.Field
            Get
                If _MetaFields_Field Is Nothing Then
                    _MetaFields_Field = New GartaNia.Fundamentals.Model.Providers.Database.MetaForms.Field(Provider:=Me)
                End If
                Return _MetaFields_Field
            End Get
        End Property
#End Region
#Region "FieldEnumValue"
        Private _MetaFieldEnumValues_FieldEnumValue As GartaNia.Fundamentals.Model.Providers.Database.MetaForms.FieldEnumValue
        ''' <summary>
        ''' The field name _MetaFieldEnumValues_FieldEnumValue differs again from the property name
        ''' MetaForms_FieldEnumValue.
        ''' </summary>
        Public Overrides ReadOnly Property MetaForms_FieldEnumValue() As Providers.MetaForms.FieldEnumValue
            Get
                If _MetaFieldEnumValues_FieldEnumValue Is Nothing Then
                    _MetaFieldEnumValues_FieldEnumValue = New GartaNia.Fundamentals.Model.Providers.Database.MetaForms.FieldEnumValue(Provider:=Me)
                End If
                Return _MetaFieldEnumValues_FieldEnumValue
            End Get
        End Property
#End Region
#End Region
#Region "Integration"
#Region "Document"
        Private _Document As Document
        ''' <summary>
        ''' Handlers in this region pass Me positionally instead of by name; the effect is the same
        ''' as Provider:=Me.
        ''' </summary>
        Public Overrides ReadOnly Property Document() As Providers.Document
            Get
                If _Document Is Nothing Then
                    ' Built only when Document is read. Reading Document does not build
                    ' DocumentContent or any other handler in this region.
                    _Document = New Document(Me)
                End If
                Return _Document
            End Get
        End Property
#End Region
#Region "DocumentContent"
        Private _DocumentContent As DocumentContent
        Public Overrides ReadOnly Property DocumentContent() As Providers.DocumentContent
            Get
                If _DocumentContent Is Nothing Then
                    _DocumentContent = New DocumentContent(Me)
                End If
                Return _DocumentContent
            End Get
        End Property
#End Region
#Region "TemplateFolder"
        Private _TemplateFolder As TemplateFolder
        Public Overrides ReadOnly Property TemplateFolder() As Providers.TemplateFolder
            Get
                If _TemplateFolder Is Nothing Then
                    _TemplateFolder = New TemplateFolder(Me)
                End If
                Return _TemplateFolder
            End Get
        End Property
#End Region
#Region "DocumentType"
        Private _DocumentType As DocumentType
        Public Overrides ReadOnly Property DocumentType() As Providers.DocumentType
            Get
                If _DocumentType Is Nothing Then
                    _DocumentType = New DocumentType(Me)
                End If
                Return _DocumentType
            End Get
        End Property
#End Region
#Region "DocumentFlowType"
        Private _DocumentFlowType As DocumentFlowType
        ''' <summary>
        ''' DocumentFlow and the DocumentFlow... handlers after it each keep their own field, so
        ''' every one of them is created independently on its own first read.
        ''' </summary>
        Public Overrides ReadOnly Property DocumentFlowType() As Providers.DocumentFlowType
            Get
                If _DocumentFlowType Is Nothing Then
                    _DocumentFlowType = New DocumentFlowType(Me)
                End If
                Return _DocumentFlowType
            End Get
        End Property
#End Region
#Region "DocumentFlow"
        Private _DocumentFlow As DocumentFlow
        Public Overrides ReadOnly Property DocumentFlow() As Providers.DocumentFlow
            Get
                If _DocumentFlow Is Nothing Then
                    _DocumentFlow = New DocumentFlow(Me)
                End If
                Return _DocumentFlow
            End Get
        End Property
#End Region
#Region "DocumentFlowDisplayStatusItem"
        Private _DocumentFlowDisplayStatusItem As DocumentFlowDisplayStatusItem
        Public Overrides ReadOnly Property DocumentFlowDisplayStatusItem() As Providers.DocumentFlowDisplayStatusItem
            Get
                If _DocumentFlowDisplayStatusItem Is Nothing Then
                    _DocumentFlowDisplayStatusItem = New DocumentFlowDisplayStatusItem(Me)
                End If
                Return _DocumentFlowDisplayStatusItem
            End Get
        End Property
#End Region
#Region "DocumentFlowPredefinedActor"
        Private _DocumentFlowPredefinedActor As DocumentFlowPredefinedActor
        Public Overrides ReadOnly Property DocumentFlowPredefinedActor() As Providers.DocumentFlowPredefinedActor
            Get
                If _DocumentFlowPredefinedActor Is Nothing Then
                    _DocumentFlowPredefinedActor = New DocumentFlowPredefinedActor(Me)
                End If
                Return _DocumentFlowPredefinedActor
            End Get
        End Property
#End Region
#Region "DocumentFlowResponseType"
        Private _DocumentFlowResponseType As DocumentFlowResponseType
        Public Overrides ReadOnly Property DocumentFlowResponseType() As Providers.DocumentFlowResponseType
            Get
                If _DocumentFlowResponseType Is Nothing Then
                    _DocumentFlowResponseType = New DocumentFlowResponseType(Me)
                End If
                Return _DocumentFlowResponseType
            End Get
        End Property
#End Region
#Region "DocumentFlowAction"
        Private _DocumentFlowAction As DocumentFlowAction
        Public Overrides ReadOnly Property DocumentFlowAction() As Providers.DocumentFlowAction
            Get
                If _DocumentFlowAction Is Nothing Then
                    _DocumentFlowAction = New DocumentFlowAction(Me)
                End If
                Return _DocumentFlowAction
            End Get
        End Property
#End Region
#Region "FileType"
        Private _FileType As FileType
        Public Overrides ReadOnly Property FileType() As Providers.FileType
            Get
                If _FileType Is Nothing Then
                    _FileType = New FileType(Me)
                End If
                Return _FileType
            End Get
        End Property
#End Region
#Region "FileStatus"
        Private _FileStatus As FileStatus
        Public Overrides ReadOnly Property FileStatus() As Providers.FileStatus
            Get
                If _FileStatus Is Nothing Then
                    _FileStatus = New FileStatus(Me)
                End If
                Return _FileStatus
            End Get
        End Property
#End Region
#Region "GeneralNotificationType"
        Private _GeneralNotificationType As GeneralNotificationType
        Public Overrides ReadOnly Property GeneralNotificationType() As Providers.GeneralNotificationType
            Get
                If _GeneralNotificationType Is Nothing Then
                    _GeneralNotificationType = New GeneralNotificationType(Me)
                End If
                Return _GeneralNotificationType
            End Get
        End Property
#End Region
#Region "TaskType"
        Private _TaskType As TaskType
        Public Overrides ReadOnly Property TaskType() As Providers.TaskType
            Get
                If _TaskType Is Nothing Then
                    _TaskType = New TaskType(Me)
                End If
                Return _TaskType
            End Get
        End Property
#End Region
#Region "GeneralNotificationLink"
        Private _GeneralNotificationLink As GeneralNotificationLink
        Public Overrides ReadOnly Property GeneralNotificationLink() As Providers.GeneralNotificationLink
            Get
                If _GeneralNotificationLink Is Nothing Then
                    _GeneralNotificationLink = New GeneralNotificationLink(Me)
                End If
                Return _GeneralNotificationLink
            End Get
        End Property
#End Region
#Region "File"
        Private _File As File
        ''' <summary>
        ''' File is an ordinary handler property here; inside this class the name refers to this
        ''' member, not to a file API.
        ''' </summary>
        Public Overrides ReadOnly Property File() As Providers.File
            Get
                If _File Is Nothing Then
                    _File = New File(Me)
                End If
                Return _File
            End Get
        End Property
#End Region
#Region "FileFolder"
        Private _FileFolder As FileFolder
        Public Overrides ReadOnly Property FileFolder() As Providers.FileFolder
            Get
                If _FileFolder Is Nothing Then
                    _FileFolder = New FileFolder(Me)
                End If
                Return _FileFolder
            End Get
        End Property
#End Region
#Region "Search"
        Private _Search As Search
        ''' <summary>
        ''' The return type is Providers.Search.Search, a class with the same name as its namespace,
        ''' so it is written qualified. The field holds the unqualified Search type.
        ''' </summary>
        Public Overrides ReadOnly Property Search() As Providers.Search.Search
            Get
                If _Search Is Nothing Then
                    _Search = New Search(Me)
                End If
                Return _Search
            End Get
        End Property
#End Region
#Region "SearchFilterItem"
        Private _SearchFilterItem As SearchFilterItem
        ''' <summary>
        ''' This handler returns a type from the Providers.SearchFilter namespace, while the
        ''' neighbouring search handlers come from Providers.Search.
        ''' </summary>
        Public Overrides ReadOnly Property SearchFilterItem() As Providers.SearchFilter.SearchFilterItem
            Get
                If _SearchFilterItem Is Nothing Then
                    _SearchFilterItem = New SearchFilterItem(Me)
                End If
                Return _SearchFilterItem
            End Get
        End Property
#End Region
#Region "SearchCriteria"
        Private _SearchCriteria As SearchCriteria
        Public Overrides ReadOnly Property SearchCriteria() As Providers.Search.SearchCriteria
            Get
                If _SearchCriteria Is Nothing Then
                    _SearchCriteria = New SearchCriteria(Me)
                End If
                Return _SearchCriteria
            End Get
        End Property
#End Region
#Region "SearchResultView"
        Private _SearchResultView As SearchResultView
        Public Overrides ReadOnly Property SearchResultView() As Providers.SearchResultView
            Get
                If _SearchResultView Is Nothing Then
                    _SearchResultView = New SearchResultView(Me)
                End If
                Return _SearchResultView
            End Get
        End Property
#End Region
#Region "SearchResultViewColumn"
        Private _SearchResultViewColumn As SearchResultViewColumn
        Public Overrides ReadOnly Property SearchResultViewColumn() As Providers.SearchResultViewColumn
            Get
                If _SearchResultViewColumn Is Nothing Then
                    _SearchResultViewColumn = New SearchResultViewColumn(Me)
                End If
                Return _SearchResultViewColumn
            End Get
        End Property
#End Region
#Region "UserToken"
        Private _UserToken As UserToken
        Public Overrides ReadOnly Property UserToken() As Providers.UserToken
            Get
                If _UserToken Is Nothing Then
                    _UserToken = New UserToken(Me)
                End If
                Return _UserToken
            End Get
        End Property
#End Region
#Region "SearchPreferences"
        Private _SearchPreferences As SearchPreferences
        Public Overrides ReadOnly Property SearchPreferences() As Providers.Search.SearchPreferences
            Get
                If _SearchPreferences Is Nothing Then
                    _SearchPreferences = New SearchPreferences(Me)
                End If
                Return _SearchPreferences
            End Get
        End Property
#End Region
#Region "SearchResult"
        Private _SearchResult As SearchResult
        Public Overrides ReadOnly Property SearchResult() As Providers.Search.SearchResult
            Get
                If _SearchResult Is Nothing Then
                    _SearchResult = New SearchResult(Me)
                End If
                Return _SearchResult
            End Get
        End Property
#End Region
#Region "Caching"
        ''' <summary>
        ''' Shared default of 10 seconds that applies to all providers until the setter changes it.
        ''' </summary>
        Private Shared _UserInformationCacheTimeOut As Integer = 10 'seconds
        ''' <summary>
        ''' The value is in seconds and backed by a Shared field. Setting it on any provider changes
        ''' the refresh interval for every provider and for the running cache thread. -1 disables
        ''' refreshing; 0 and values below -1 are rejected.
        ''' </summary>
        Public Property UserInformationCacheTimeOut() As Integer
            Get
                ' Reads the Shared field, so every provider reports the same value, including a
                ' value that was set through another provider.
                Return _UserInformationCacheTimeOut
            End Get
            Set(ByVal value As Integer)
                ' Both checks run before anything is stored, so a rejected value leaves both the
                ' timeout and the engine untouched.
                If value = 0 Then
                    Throw New ArgumentOutOfRangeException("value", value, "Zero cannot be used as an argument for the cache time out, only -1 (cache disabled) or positive values are valid")
                End If
                If value < -1 Then
                    Throw New ArgumentOutOfRangeException("value", value, "Values below -1 cannot be used as an argument for the cache time out, only -1 (cache disabled) or positive values are valid")
                End If
                ' Stored before the engine starts, so the engine's first TimeOutValueNeeded
                ' already sees the new value.
                _UserInformationCacheTimeOut = value
                ' Example: setting 30 on a provider when no engine exists yet creates an engine
                ' bound to that provider and starts its thread. Setting 5 later, on any provider,
                ' only changes the Shared value, which the running engine reads on its next pass,
                ' after its current sleep has ended.
                If value > 0 Then
                    ' The engine is Shared and created only once. It stays bound to the provider
                    ' that first enabled it: that provider's connection string and UserInformation
                    ' handler are used for every load, even when later providers set the timeout.
                    If _CacheEngine Is Nothing Then
                        ' Me becomes the engine's provider for the engine's whole life.
                        ' GetSqlServerTime uses Me.ConnectionString, and the load handlers call
                        ' Me.UserInformation.
                        _CacheEngine = New CacheEngine(Me)
                        ' Start returns at once and the full load runs on the engine's own thread,
                        ' so CachedUserInformation can still be Nothing right after this setter
                        ' returns.
                        _CacheEngine.Start()
                    End If
                ElseIf value = -1 Then
                    ' -1 only stops the existing engine. The cached dictionary is kept as it is.
                    If _CacheEngine IsNot Nothing Then
                        _CacheEngine.Stop()
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' Shared and declared WithEvents so the Shared handlers below are wired through their
        ''' Handles clauses. The events are raised on the cache thread, so those handlers run there,
        ''' not on the caller's thread.
        ''' </summary>
        Private Shared WithEvents _CacheEngine As CacheEngine

        ''' <summary>
        ''' Replaces the shared dictionary with a new one filled from all user information. When two
        ''' rows share a UserId, the later row wins.
        ''' </summary>
        Private Shared Sub OnLoadAll(ByVal sender As Object, ByVal e As CacheEngine.LoadAllEventArgs) Handles _CacheEngine.LoadAll
            ' A new dictionary is assigned rather than the old one being cleared, so a caller
            ' still holding the previous reference keeps the previous entries.
            _CachedUserInformation = New GartaNiaDictionary(Of Integer, Model.Users.UserInformation)
            ' The cast requires the database implementation of UserInformation, because LoadAll is
            ' declared there. e.Provider is the provider the engine was created with.
            Dim items As GartaNiaObjectList(Of Model.Users.UserInformation) = CType(e.Provider.UserInformation, GartaNia.Fundamentals.Model.Providers.Database.UserInformation).LoadAll
            ' Example: rows for UserId 4, 7 and then 4 again leave two entries, with the second
            ' row for 4 in place. An empty result leaves an empty dictionary, not Nothing.
            For Each aUserInformation As Model.Users.UserInformation In items
                If _CachedUserInformation.ContainsKey(aUserInformation.UserId) Then
                    _CachedUserInformation(aUserInformation.UserId) = aUserInformation
                Else
                    _CachedUserInformation.Add(aUserInformation.UserId, aUserInformation)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Merges users changed since e.LastLoadTime into the shared dictionary. Entries are only
        ''' added or replaced here, never removed.
        ''' </summary>
        Private Shared Sub OnLoadChanged(ByVal sender As Object, ByVal e As CacheEngine.LoadChangedEventArgs) Handles _CacheEngine.LoadChanged
            ' After ClearCache the dictionary is recreated here, holding only users changed since
            ' the last pass until the next full load.
            If _CachedUserInformation Is Nothing Then _CachedUserInformation = New GartaNiaDictionary(Of Integer, Model.Users.UserInformation)
            ' The window start comes from the engine. Rows returned are merged on top of what the
            ' dictionary already holds, so users missing from this result keep their cached
            ' entries.
            Dim items As GartaNiaObjectList(Of Model.Users.UserInformation) = CType(e.Provider.UserInformation, GartaNia.Fundamentals.Model.Providers.Database.UserInformation).LoadChanged(e.LastLoadTime)
            For Each aUserInformation As Model.Users.UserInformation In items
                ' Same insert-or-replace step as in OnLoadAll, so a user changed twice in one
                ' window ends with the last row returned for them.
                If _CachedUserInformation.ContainsKey(aUserInformation.UserId) Then
                    _CachedUserInformation(aUserInformation.UserId) = aUserInformation
                Else
                    _CachedUserInformation.Add(aUserInformation.UserId, aUserInformation)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Hands the shared timeout to the engine, overriding its 60-second preset.
        ''' </summary>
        Private Shared Sub OnTimeOutValueNeeded(ByVal sender As Object, ByVal e As CacheEngine.TimeOutValueNeededEventArgs) Handles _CacheEngine.TimeOutValueNeeded
            ' Called once per engine pass, just before the sleep, so the value in force at that
            ' moment sets the length of the next interval.
            e.TimeOut = _UserInformationCacheTimeOut
        End Sub
#Region "CachedUserInformation"
        ''' <summary>
        ''' One dictionary for the whole process, written by the cache thread's handlers, by
        ''' ClearCache and by the CachedUserInformation setter.
        ''' </summary>
        Private Shared _CachedUserInformation As GartaNiaDictionary(Of Integer, Model.Users.UserInformation)
        ''' <summary>
        ''' Shared across all providers. It is Nothing before the first full load finishes and after
        ''' ClearCache. Assigning it replaces the dictionary for every provider.
        ''' </summary>
        Public Property CachedUserInformation() As GartaNiaDictionary(Of Integer, Model.Users.UserInformation)
            Get
                ' Has the same effect as returning the field directly: Nothing is returned when
                ' the field is Nothing.
                If _CachedUserInformation Is Nothing Then
                    Return Nothing
                Else
                    Return _CachedUserInformation
                End If
            End Get
            Set(ByVal value As GartaNiaDictionary(Of Integer, Model.Users.UserInformation))
                ' Assigning Nothing drops the reference without clearing the old dictionary,
                ' unlike ClearCache. The next LoadChanged pass then starts a new dictionary with
                ' only the changed users.
                _CachedUserInformation = value
            End Set
        End Property
        ''' <summary>
        ''' Clear runs before the reference is dropped, so callers still holding the old dictionary
        ''' also see it emptied. The cache thread keeps running and repopulates on its next pass.
        ''' </summary>
        Public Shared Sub ClearCache()
            If _CachedUserInformation IsNot Nothing Then
                _CachedUserInformation.Clear()
                _CachedUserInformation = Nothing
            End If
        End Sub
#End Region
#End Region

#End Region
#Region "Users"
#Region "UserInformation"
        ''' <summary>
        ''' The field holds the Database UserInformation type. OnLoadAll and OnLoadChanged depend on
        ''' this when they cast the abstract property back to reach LoadAll and LoadChanged.
        ''' </summary>
        Private _UserInformation As UserInformation
        Public Overrides ReadOnly Property UserInformation() As Providers.Users.UserInformation
            Get
                If _UserInformation Is Nothing Then
                    ' If nothing else has read this property yet, the engine's first full load is
                    ' what creates the handler on the engine's provider.
                    _UserInformation = New UserInformation(provider:=Me)
                End If
                Return _UserInformation
            End Get
        End Property
#End Region
#End Region
#Region "DocumentVersion"
        Private _DocumentVersion As DocumentVersion
        ''' <summary>
        ''' Document versions have two handlers, this one and DocumentVersionForDocumentDataMove
        ''' below, each with its own field and its own instance.
        ''' </summary>
        Public Overrides ReadOnly Property DocumentVersion() As Providers.DocumentVersion
            Get
                If _DocumentVersion Is Nothing Then
                    _DocumentVersion = New DocumentVersion(Me)
                End If
                Return _DocumentVersion
            End Get
        End Property
#End Region
#Region "DocumentVersionForDocumentDataMove"
        Private _DocumentVersionForDocumentDataMove As DocumentVersionForDocumentDataMove
        Public Overrides ReadOnly Property DocumentVersionForDocumentDataMove() As Providers.DocumentVersionForDocumentDataMove
            Get
                If _DocumentVersionForDocumentDataMove Is Nothing Then
                    _DocumentVersionForDocumentDataMove = New DocumentVersionForDocumentDataMove(Me)
                End If
                Return _DocumentVersionForDocumentDataMove
            End Get
        End Property
#End Region
#Region "DocumentStatus"
        Private _DocumentStatus As DocumentStatus
        Public Overrides ReadOnly Property DocumentStatus() As Providers.DocumentStatus
            Get
                If _DocumentStatus Is Nothing Then
                    _DocumentStatus = New DocumentStatus(Me)
                End If
                Return _DocumentStatus
            End Get
        End Property
#End Region
#Region "DocumentStatusProperty"
        Private _DocumentStatusProperty As DocumentStatusProperty
        ''' <summary>
        ''' DocumentStatus, DocumentStatusProperty and DocumentStatusPropertyDocumentStatus are
        ''' three independent handlers, each created only on its own first read.
        ''' </summary>
        Public Overrides ReadOnly Property DocumentStatusProperty() As Providers.DocumentStatusProperty
            Get
                If _DocumentStatusProperty Is Nothing Then
                    _DocumentStatusProperty = New DocumentStatusProperty(Me)
                End If
                Return _DocumentStatusProperty
            End Get
        End Property
#End Region
#Region "DocumentStatusPropertyDocumentStatus"
        Private _DocumentStatusPropertyDocumentStatus As DocumentStatusPropertyDocumentStatus
        Public Overrides ReadOnly Property DocumentStatusPropertyDocumentStatus() As Providers.DocumentStatusPropertyDocumentStatus
            Get
                If _DocumentStatusPropertyDocumentStatus Is Nothing Then
                    _DocumentStatusPropertyDocumentStatus = New DocumentStatusPropertyDocumentStatus(Me)
                End If
                Return _DocumentStatusPropertyDocumentStatus
            End Get
        End Property
#End Region
#Region "DocumentDirection"
        Private _DocumentDirection As DocumentDirection
        Public Overrides ReadOnly Property DocumentDirection() As Providers.DocumentDirection
            Get
                If _DocumentDirection Is Nothing Then
                    _DocumentDirection = New DocumentDirection(Me)
                End If
                Return _DocumentDirection
            End Get
        End Property
#End Region
#Region "PathElement"
        Private _PathElement As PathElement
        Public Overrides ReadOnly Property PathElement() As Providers.PathElement
            Get
                If _PathElement Is Nothing Then
                    _PathElement = New PathElement(Me)
                End If
                Return _PathElement
            End Get
        End Property
#End Region
#Region "Indexing"
        ''' <summary>
        ''' This field and the three below are declared with the Providers.Indexing base types,
        ''' while the objects stored in them are built with the Indexing.* names from this
        ''' namespace. Through these fields only base members are reachable without a cast.
        ''' </summary>
        Private _DocumentIndexing As Providers.Indexing.DocumentIndexing
        Public Overrides ReadOnly Property DocumentIndexing() As Providers.Indexing.DocumentIndexing
            Get
                If _DocumentIndexing Is Nothing Then
                    _DocumentIndexing = New Indexing.DocumentIndexing(Me)
                End If
                Return _DocumentIndexing
            End Get
        End Property
        Private _UnusedIndexes As Providers.Indexing.UnusedIndexes
        Public Overrides ReadOnly Property UnusedIndexes() As Providers.Indexing.UnusedIndexes
            Get
                If _UnusedIndexes Is Nothing Then
                    _UnusedIndexes = New Indexing.UnusedIndexes(Me)
                End If
                Return _UnusedIndexes
            End Get
        End Property
        Private _DocumentIndexData As Providers.Indexing.DocumentIndexData
        Public Overrides ReadOnly Property DocumentIndexData() As Providers.Indexing.DocumentIndexData
            Get
                If _DocumentIndexData Is Nothing Then
                    _DocumentIndexData = New Indexing.DocumentIndexData(Me)
                End If
                Return _DocumentIndexData
            End Get
        End Property
        Private _DocumentIndexError As Providers.Indexing.DocumentIndexError
        Public Overrides ReadOnly Property DocumentIndexError() As Providers.Indexing.DocumentIndexError
            Get
                If _DocumentIndexError Is Nothing Then
                    _DocumentIndexError = New Indexing.DocumentIndexError(Me)
                End If
                Return _DocumentIndexError
            End Get
        End Property
#End Region
#Region "Address"
        Private _Address As Address
        ''' <summary>
        ''' The return types for Address, EmailAddress and Phone come from Providers.Users, while
        ''' AddressType, EmailAddressType and PhoneType below come from Providers.AddressBook.
        ''' </summary>
        Public Overrides ReadOnly Property Address() As Providers.Users.Address
            Get
                If _Address Is Nothing Then
                    _Address = New Address(Me)
                End If
                Return _Address
            End Get
        End Property
#End Region
#Region "DocumentKey"
        Private _DocumentKey As DocumentKey
        Public Overrides ReadOnly Property DocumentKey() As Providers.DocumentKey
            Get
                If _DocumentKey Is Nothing Then
                    _DocumentKey = New DocumentKey(Me)
                End If
                Return _DocumentKey
            End Get
        End Property
#End Region
#Region "EmailAddress"
        Private _EmailAddress As EmailAddress
        Public Overrides ReadOnly Property EmailAddress() As Providers.Users.EmailAddress
            Get
                If _EmailAddress Is Nothing Then
                    _EmailAddress = New EmailAddress(Me)
                End If
                Return _EmailAddress
            End Get
        End Property
#End Region
#Region "Phone"
        Private _Phone As Phone
        Public Overrides ReadOnly Property Phone() As Providers.Users.Phone
            Get
                If _Phone Is Nothing Then
                    _Phone = New Phone(Me)
                End If
                Return _Phone
            End Get
        End Property
#End Region
#Region "AddressType"
        Private _AddressType As AddressType
        Public Overrides ReadOnly Property AddressType() As Providers.AddressBook.AddressType
            Get
                If _AddressType Is Nothing Then
                    _AddressType = New AddressType(Me)
                End If
                Return _AddressType
            End Get
        End Property
#End Region
#Region "EmailAddressType"
        Private _EmailAddressType As EmailAddressType
        Public Overrides ReadOnly Property EmailAddressType() As Providers.AddressBook.EmailAddressType
            Get
                If _EmailAddressType Is Nothing Then
                    _EmailAddressType = New EmailAddressType(Me)
                End If
                Return _EmailAddressType
            End Get
        End Property
#End Region
#Region "PhoneType"
        Private _PhoneType As PhoneType
        Public Overrides ReadOnly Property PhoneType() As Providers.AddressBook.PhoneType
            Get
                If _PhoneType Is Nothing Then
                    _PhoneType = New PhoneType(Me)
                End If
                Return _PhoneType
            End Get
        End Property
#End Region
#Region "PropertyProfile"
        Private _PropertyProfile As PropertyProfile
        Public Overrides ReadOnly Property PropertyProfile() As Providers.MicrosoftOfficeProperty.PropertyProfile
            Get
                If _PropertyProfile Is Nothing Then
                    _PropertyProfile = New PropertyProfile(Me)
                End If
                Return _PropertyProfile
            End Get
        End Property
#End Region
#Region "Property"
        Private _Property As Database.MicrosoftOfficeProperty.Property
        ''' <summary>
        ''' [Property] is bracketed because Property is a VB keyword. The field and the constructor
        ''' name the Database.MicrosoftOfficeProperty type in full.
        ''' </summary>
        Public Overrides ReadOnly Property [Property]() As GartaNia.Fundamentals.Model.Providers.MicrosoftOfficeProperty.Property
            Get
                If _Property Is Nothing Then
                    _Property = New Database.MicrosoftOfficeProperty.Property(Me)
                End If
                Return _Property
            End Get
        End Property
#End Region
#Region "Part"
        Private _Part As Part
        Public Overrides ReadOnly Property Part() As Providers.Part
            Get
                If _Part Is Nothing Then
                    _Part = New Part(Me)
                End If
                Return _Part
            End Get
        End Property
#End Region
#Region "DestinationLog"
        Private _DestinationLog As DestinationLog
        Public Overrides ReadOnly Property DestinationLog() As Providers.Email.DestinationLog
            Get
                If _DestinationLog Is Nothing Then
                    _DestinationLog = New DestinationLog(Me)
                End If
                Return _DestinationLog
            End Get
        End Property
#End Region
#Region "Company"
        Private _Company As CompanyPart
        ''' <summary>
        ''' The property is named Company, but both the stored handler and the Providers return type
        ''' are CompanyPart.
        ''' </summary>
        Public Overrides ReadOnly Property Company() As Providers.CompanyPart
            Get
                If _Company Is Nothing Then
                    _Company = New CompanyPart(Me)
                End If
                Return _Company
            End Get
        End Property
#End Region
#Region "Person"
        Private _Person As PersonPart
        ''' <summary>
        ''' As with Company, the property Person returns the PersonPart type.
        ''' </summary>
        Public Overrides ReadOnly Property Person() As Providers.PersonPart
            Get
                If _Person Is Nothing Then
                    _Person = New PersonPart(Me)
                End If
                Return _Person
            End Get
        End Property
#End Region
#Region "DocumentStore"
        Private _DocumentStore As DocumentStore
        Public Overrides ReadOnly Property DocumentStore() As Providers.DocumentStore
            Get
                If _DocumentStore Is Nothing Then
                    _DocumentStore = New DocumentStore(Me)
                End If
                Return _DocumentStore
            End Get
        End Property
#End Region
#Region "Taxonomy"
        Private _Item As Taxonomy.Item
        ''' <summary>
        ''' Item and TaxonomyType below are both built from the Database.Taxonomy namespace, named
        ''' with a Taxonomy prefix rather than in full.
        ''' </summary>
        Public Overrides ReadOnly Property Item() As Providers.Taxonomy.Item
            Get
                If _Item Is Nothing Then
                    _Item = New Taxonomy.Item(Me)
                End If
                Return _Item
            End Get
        End Property
        Private _TaxonomyType As Taxonomy.TaxonomyType
        Public Overrides ReadOnly Property TaxonomyType() As Providers.Taxonomy.TaxonomyType
            Get
                If _TaxonomyType Is Nothing Then
                    _TaxonomyType = New Taxonomy.TaxonomyType(Me)
                End If
                Return _TaxonomyType
            End Get
        End Property
#End Region
#Region "NotificationReminder"
        Private _NotificationReminder As NotificationReminder
        Public Overrides ReadOnly Property NotificationReminder() As Providers.NotificationReminder
            Get
                If _NotificationReminder Is Nothing Then
                    _NotificationReminder = New NotificationReminder(Me)
                End If
                Return _NotificationReminder
            End Get
        End Property
#End Region
#Region "NotificationReminderLog"
        Private _NotificationReminderLog As NotificationReminderLog
        Public Overrides ReadOnly Property NotificationReminderLog() As Providers.NotificationReminderLog
            Get
                If _NotificationReminderLog Is Nothing Then
                    _NotificationReminderLog = New NotificationReminderLog(Me)
                End If
                Return _NotificationReminderLog
            End Get
        End Property
#End Region
#Region "Notification"
        Private _Notification As Notification
        Public Overrides ReadOnly Property Notification() As Providers.Notification
            Get
                If _Notification Is Nothing Then
                    _Notification = New Notification(Me)
                End If
                Return _Notification
            End Get
        End Property
#End Region
#Region "NotificationReference"
        Private _NotificationReference As NotificationReference
        Public Overrides ReadOnly Property NotificationReference() As Providers.NotificationReference
            Get
                If _NotificationReference Is Nothing Then
                    _NotificationReference = New NotificationReference(Me)
                End If
                Return _NotificationReference
            End Get
        End Property
#End Region
#Region "MostRecentlyUsed"
        Private _MostRecentlyUsed As MostRecentlyUsed
        Public Overrides ReadOnly Property MostRecentlyUsed() As Providers.MostRecentlyUsed
            Get
                If _MostRecentlyUsed Is Nothing Then
                    _MostRecentlyUsed = New MostRecentlyUsed(Me)
                End If
                Return _MostRecentlyUsed
            End Get
        End Property
#End Region
#Region "OrganizationalUnit"
        Private _OrganizationalUnit As OrganizationalUnit
        Public Overrides ReadOnly Property OrganizationalUnit() As Providers.OrganizationalUnit
            Get
                If _OrganizationalUnit Is Nothing Then
                    _OrganizationalUnit = New OrganizationalUnit(Me)
                End If
                Return _OrganizationalUnit
            End Get
        End Property
#End Region
#Region "OrganizationalUnitFolder"
        Private _OrganizationalUnitFolder As OrganizationalUnitFolder
        Public Overrides ReadOnly Property OrganizationalUnitFolder() As Providers.OrganizationalUnitFolder
            Get
                If _OrganizationalUnitFolder Is Nothing Then
                    _OrganizationalUnitFolder = New OrganizationalUnitFolder(Me)
                End If
                Return _OrganizationalUnitFolder
            End Get
        End Property
#End Region
#Region "Permission"
        Private _Permission As Permission
        Public Overrides ReadOnly Property Permission() As Providers.Permission
            Get
                If _Permission Is Nothing Then
                    _Permission = New Permission(Me)
                End If
                Return _Permission
            End Get
        End Property
#End Region
#Region "Function"
        Private _Function As [Function]
        ''' <summary>
        ''' [Function] is bracketed because Function is a VB keyword; the field type and the
        ''' constructor use the same escaped name.
        ''' </summary>
        Public Overrides ReadOnly Property [Function]() As Providers.Function
            Get
                If _Function Is Nothing Then
                    _Function = New [Function](Me)
                End If
                Return _Function
            End Get
        End Property
#End Region
#Region "Role"
        Private _Role As Role
        Public Overrides ReadOnly Property Role() As Providers.Role
            Get
                If _Role Is Nothing Then
                    _Role = New Role(Me)
                End If
                Return _Role
            End Get
        End Property
#End Region
#Region "RoleForItemSearchEntry"
        Private _RoleForItemSearchEntry As RoleForItemSearchEntry
        Public Overrides ReadOnly Property RoleForItemSearchEntry() As Providers.RoleForItemSearchEntry
            Get
                If _RoleForItemSearchEntry Is Nothing Then
                    _RoleForItemSearchEntry = New RoleForItemSearchEntry(Me)
                End If
                Return _RoleForItemSearchEntry
            End Get
        End Property
#End Region
#Region "User"
        ''' <summary>
        ''' Declared with the Providers.Users.User base type. Providers.Database.User is spelled out
        ''' in full because the constructors of this class also use Model.Users.User, a different
        ''' type.
        ''' </summary>
        Private _User As Providers.Users.User
        Public Overrides ReadOnly Property User() As Providers.Users.User
            Get
                If _User Is Nothing Then
                    _User = New Providers.Database.User(Me)
                End If
                Return _User
            End Get
        End Property
#End Region
#Region "Group"
        ''' <summary>
        ''' Like User, the field uses the Providers.Users base type and the constructor names
        ''' Providers.Database.Group in full.
        ''' </summary>
        Private _Group As Providers.Users.Group
        Public Overrides ReadOnly Property Group() As Providers.Users.Group
            Get
                If _Group Is Nothing Then
                    _Group = New Providers.Database.Group(Me)
                End If
                Return _Group
            End Get
        End Property
#End Region
#Region "Contact"
        Private _Contact As Contact
        Public Overrides ReadOnly Property Contact() As Providers.AddressBook.Contact
            Get
                If _Contact Is Nothing Then
                    _Contact = New Contact(Me)
                End If
                Return _Contact
            End Get
        End Property
#End Region
#Region "CompanyPersonRelation"
        Private _CompanyPersonRelation As CompanyPersonRelation
        Public Overrides ReadOnly Property CompanyPersonRelation() As Providers.AddressBook.CompanyPersonRelation
            Get
                If _CompanyPersonRelation Is Nothing Then
                    _CompanyPersonRelation = New CompanyPersonRelation(Me)
                End If
                Return _CompanyPersonRelation
            End Get
        End Property
#End Region
#Region "ContactSearchResult"
        Private _ContactSearchResult As Providers.AddressBook.ContactSearchResult
        Public Overrides ReadOnly Property ContactSearchResult() As Providers.AddressBook.ContactSearchResult
            Get
                If _ContactSearchResult Is Nothing Then
                    ' Unlike most handlers, the object built here is of the Providers.AddressBook
                    ' type itself; no Database subtype is named.
                    _ContactSearchResult = New Providers.AddressBook.ContactSearchResult(Me)
                End If
                Return _ContactSearchResult
            End Get
        End Property
#End Region
#Region "Preferences"
#Region "UserPreferences"
        Private _UserPreferences As UserPreferences
        Public Overrides ReadOnly Property UserPreferences() As Providers.Preferences.UserPreferences
            Get
                If _UserPreferences Is Nothing Then
                    _UserPreferences = New UserPreferences(Me)
                End If
                Return _UserPreferences
            End Get
        End Property
#End Region
#End Region
#Region "Setting"
        Private _Setting As Setting
        ''' <summary>
        ''' The property returns Providers.Setting.Value, while the field, the handler type and the
        ''' property name are all Setting.
        ''' </summary>
        Public Overrides ReadOnly Property Setting() As Providers.Setting.Value
            Get
                If _Setting Is Nothing Then
                    _Setting = New Setting(Me)
                End If
                Return _Setting
            End Get
        End Property
#End Region
#Region "SettingLog"
        ''' <summary>
        ''' The field uses the Providers.Setting base type; the SettingLog object stored in it is
        ''' built from the unqualified name.
        ''' </summary>
        Private _SettingLog As Providers.Setting.SettingLog
        Public Overrides ReadOnly Property SettingLog() As Providers.Setting.SettingLog
            Get
                If _SettingLog Is Nothing Then
                    _SettingLog = New SettingLog(Me)
                End If
                Return _SettingLog
            End Get
        End Property
#End Region
#Region "Test"
        Private _Test As Test
        Public Overrides ReadOnly Property Test() As Providers.Test
            Get
                If _Test Is Nothing Then
                    _Test = New Test(Me)
                End If
                Return _Test
            End Get
        End Property
#End Region
#Region "NotificationEmailSentDates"
        Private _NotificationEmailSentDates As NotificationEmailSentDates
        Public Overrides ReadOnly Property NotificationEmailSentDates() As Providers.NotificationEmailSentDates
            Get
                If _NotificationEmailSentDates Is Nothing Then
                    _NotificationEmailSentDates = New NotificationEmailSentDates(Me)
                End If
                Return _NotificationEmailSentDates
            End Get
        End Property
#End Region
#Region "Localization"
        ''' <summary>
        ''' The four localization fields in this region are declared with the Providers.Localization
        ''' base types, while the objects are built through the Localization.* names.
        ''' </summary>
        Private _Label As Providers.Localization.Label
        Public Overrides ReadOnly Property Label() As Providers.Localization.Label
            Get
                If _Label Is Nothing Then
                    _Label = New Localization.Label(Me)
                End If
                Return _Label
            End Get
        End Property
        Private _LabelItem As Providers.Localization.LabelItem
        Public Overrides ReadOnly Property LabelItem() As Providers.Localization.LabelItem
            Get
                If _LabelItem Is Nothing Then
                    _LabelItem = New Localization.LabelItem(Me)
                End If
                Return _LabelItem
            End Get
        End Property
        Private _CustomLabelItem As Providers.Localization.CustomLabelItem
        Public Overrides ReadOnly Property CustomLabelItem() As Providers.Localization.CustomLabelItem
            Get
                If _CustomLabelItem Is Nothing Then
                    _CustomLabelItem = New Localization.CustomLabelItem(Me)
                End If
                Return _CustomLabelItem
            End Get
        End Property
        Private _CustomLabelItemChangeLog As Providers.Localization.CustomLabelItemChangeLog
        Public Overrides ReadOnly Property CustomLabelItemChangeLog() As Providers.Localization.CustomLabelItemChangeLog
            Get
                If _CustomLabelItemChangeLog Is Nothing Then
                    _CustomLabelItemChangeLog = New Localization.CustomLabelItemChangeLog(Me)
                End If
                Return _CustomLabelItemChangeLog
            End Get
        End Property
#End Region
#Region "Check"
        Private _Check As Check
        Public Overrides ReadOnly Property Check() As Providers.Check.Check
            Get
                If _Check Is Nothing Then
                    _Check = New Check(Me)
                End If
                Return _Check
            End Get
        End Property
#End Region
#Region "DocumentExtension"
        Private _DocumentExtension As DocumentExtension
        Public Overrides ReadOnly Property DocumentExtension() As Providers.DocumentExtension
            Get
                If _DocumentExtension Is Nothing Then
                    _DocumentExtension = New DocumentExtension(Me)
                End If
                Return _DocumentExtension
            End Get
        End Property
#End Region
#Region "DocumentFormat"
        Private _DocumentFormat As DocumentFormat
        Public Overrides ReadOnly Property DocumentFormat() As Providers.DocumentFormat
            Get
                If _DocumentFormat Is Nothing Then
                    _DocumentFormat = New DocumentFormat(Me)
                End If
                Return _DocumentFormat
            End Get
        End Property
#End Region
#Region "DocumentFormatExtension"
        Private _DocumentFormatExtension As DocumentFormatExtension
        Public Overrides ReadOnly Property DocumentFormatExtension() As Providers.DocumentFormatExtension
            Get
                If _DocumentFormatExtension Is Nothing Then
                    _DocumentFormatExtension = New DocumentFormatExtension(Me)
                End If
                Return _DocumentFormatExtension
            End Get
        End Property
#End Region
#Region "NumberSeries"
        Private _NumberSeries As NumberSeries
        Public Overrides ReadOnly Property NumberSeries() As Providers.NumberSeries
            Get
                If _NumberSeries Is Nothing Then
                    _NumberSeries = New NumberSeries(Me)
                End If
                Return _NumberSeries
            End Get
        End Property
#End Region
#Region "NumberSeriesYear"
        Private _NumberSeriesYear As NumberSeriesYear
        Public Overrides ReadOnly Property NumberSeriesYear() As Providers.NumberSeriesYear
            Get
                If _NumberSeriesYear Is Nothing Then
                    _NumberSeriesYear = New NumberSeriesYear(Me)
                End If
                Return _NumberSeriesYear
            End Get
        End Property
#End Region
#Region "GartaniaTracking"
        ''' <summary>
        ''' The field is declared with the Providers base type, not with the type that is
        ''' constructed below.
        ''' </summary>
        Private _GartaniaTracking As Providers.GartaniaTracking
        Public Overrides ReadOnly Property GartaniaTracking() As Providers.GartaniaTracking
            Get
                If _GartaniaTracking Is Nothing Then
                    _GartaniaTracking = New GartaniaTracking(Me)
                End If
                Return _GartaniaTracking
            End Get
        End Property
#End Region
#Region "EventEntry"
        Private _EventEntry As EventEntry
        Public Overrides ReadOnly Property EventEntry() As Providers.EventEntry
            Get
                If _EventEntry Is Nothing Then
                    _EventEntry = New EventEntry(Me)
                End If
                Return _EventEntry
            End Get
        End Property
#End Region
#Region "ServiceStatus"
        Private _ServiceStatus As ServiceStatus
        Public Overrides ReadOnly Property ServiceStatus() As Providers.ServiceStatus
            Get
                If _ServiceStatus Is Nothing Then
                    _ServiceStatus = New ServiceStatus(Me)
                End If
                Return _ServiceStatus
            End Get
        End Property
#End Region
#Region "Service"
        Private _Service As Service
        Public Overrides ReadOnly Property Service() As Providers.Service
            Get
                If _Service Is Nothing Then
                    _Service = New Service(Me)
                End If
                Return _Service
            End Get
        End Property
#End Region
#Region "Diagnostics"
        ''' <summary>
        ''' This provider offers no Diagnostics handler; every access throws NotSupportedException.
        ''' </summary>
        Public Overrides ReadOnly Property Diagnostics() As Providers.Diagnostics
            Get
                ' NotSupportedException here and the NotImplementedException thrown by
                ' ContextMenu, CopyCutPasteCommand, General and ZipNode are unrelated types, so a
                ' Catch for one does not catch the other. There is no field, so nothing is cached
                ' and every read throws again.
                Throw New NotSupportedException
            End Get
        End Property
#End Region
#Region "FileTypeFolder"
        Private _FileTypeFolder As FileTypeFolder
        Public Overrides ReadOnly Property FileTypeFolder() As Providers.FileTypeFolder
            Get
                If _FileTypeFolder Is Nothing Then
                    _FileTypeFolder = New FileTypeFolder(Me)
                End If
                Return _FileTypeFolder
            End Get
        End Property
#End Region
#Region "FileTypeTemplateDocument"
        Private _FileTypeTemplateDocument As FileTypeTemplateDocument
        Public Overrides ReadOnly Property FileTypeTemplateDocument() As Providers.FileTypeTemplateDocument
            Get
                If _FileTypeTemplateDocument Is Nothing Then
                    _FileTypeTemplateDocument = New FileTypeTemplateDocument(Me)
                End If
                Return _FileTypeTemplateDocument
            End Get
        End Property
#End Region
#Region "Instance"
        Private _Instance As Instance
        Public Overrides ReadOnly Property Instance() As Providers.Instance
            Get
                If _Instance Is Nothing Then
                    _Instance = New Instance(Me)
                End If
                Return _Instance
            End Get
        End Property
#End Region
#Region "EncryptContract"
        Private _EncryptContract As EncryptContract
        Public Overrides ReadOnly Property EncryptContract() As Providers.EncryptContract
            Get
                If _EncryptContract Is Nothing Then
                    _EncryptContract = New EncryptContract(Me)
                End If
                Return _EncryptContract
            End Get
        End Property
#End Region
#Region "View"
        Private _View As View
        Public Overrides ReadOnly Property View() As Providers.View
            Get
                If _View Is Nothing Then
                    _View = New View(Me)
                End If
                Return _View
            End Get
        End Property
#End Region
#Region "ViewStatus"
        Private _ViewStatus As ViewStatus
        Public Overrides ReadOnly Property ViewStatus() As Providers.ViewStatus
            Get
                If _ViewStatus Is Nothing Then
                    _ViewStatus = New ViewStatus(Me)
                End If
                Return _ViewStatus
            End Get
        End Property
#End Region
#Region "ArchiveFolder"
        Private _ArchiveFolder As ArchiveFolder
        Public Overrides ReadOnly Property ArchiveFolder() As Providers.ArchiveFolder
            Get
                If _ArchiveFolder Is Nothing Then
                    _ArchiveFolder = New ArchiveFolder(Me)
                End If
                Return _ArchiveFolder
            End Get
        End Property
#End Region
#Region "NotificationFolder"
        Private _NotificationFolder As NotificationFolder
        Public Overrides ReadOnly Property NotificationFolder() As Providers.NotificationFolder
            Get
                If _NotificationFolder Is Nothing Then
                    _NotificationFolder = New NotificationFolder(Me)
                End If
                Return _NotificationFolder
            End Get
        End Property
#End Region
#Region "DocumentFlowFolder"
        Private _DocumentFlowFolder As DocumentFlowFolder
        Public Overrides ReadOnly Property DocumentFlowFolder() As Providers.DocumentFlowFolder
            Get
                If _DocumentFlowFolder Is Nothing Then
                    _DocumentFlowFolder = New DocumentFlowFolder(Me)
                End If
                Return _DocumentFlowFolder
            End Get
        End Property
#End Region
#Region "AutomaticDiscardingArchiveFolder"
        Private _AutomaticDiscardingArchiveFolder As AutomaticDiscardingArchiveFolder
        Public Overrides ReadOnly Property AutomaticDiscardingArchiveFolder() As Providers.AutomaticDiscardingArchiveFolder
            Get
                If _AutomaticDiscardingArchiveFolder Is Nothing Then
                    _AutomaticDiscardingArchiveFolder = New AutomaticDiscardingArchiveFolder(Me)
                End If
                Return _AutomaticDiscardingArchiveFolder
            End Get
        End Property
#End Region
#Region "TemplateArchiveFolder"
        Private _TemplateArchiveFolder As TemplateArchiveFolder
        Public Overrides ReadOnly Property TemplateArchiveFolder() As Providers.TemplateArchiveFolder
            Get
                If _TemplateArchiveFolder Is Nothing Then
                    _TemplateArchiveFolder = New TemplateArchiveFolder(Me)
                End If
                Return _TemplateArchiveFolder
            End Get
        End Property
#End Region
#Region "ContactType"
        Private _ContactType As ContactType
        Public Overrides ReadOnly Property ContactType() As Providers.AddressBook.ContactType
            Get
                If _ContactType Is Nothing Then
                    _ContactType = New ContactType(Me)
                End If
                Return _ContactType
            End Get
        End Property
#End Region
#Region "HotKey"
        ''' <summary>
        ''' HotKey, Icon and IconFolder use base-typed fields; the last two return types from the
        ''' Providers.Icon namespace.
        ''' </summary>
        Private _HotKey As Providers.HotKey
        Public Overrides ReadOnly Property HotKey() As Providers.HotKey
            Get
                If _HotKey Is Nothing Then
                    _HotKey = New HotKey(Me)
                End If
                Return _HotKey
            End Get
        End Property
#End Region
#Region "Icon"
        Private _Icon As Providers.Icon.Icon
        Public Overrides ReadOnly Property Icon() As Providers.Icon.Icon
            Get
                If _Icon Is Nothing Then
                    _Icon = New Icon(Me)
                End If
                Return _Icon
            End Get
        End Property
#End Region
#Region "IconFolder"
        Private _IconFolder As Providers.Icon.IconFolder
        Public Overrides ReadOnly Property IconFolder() As Providers.Icon.IconFolder
            Get
                If _IconFolder Is Nothing Then
                    _IconFolder = New IconFolder(Me)
                End If
                Return _IconFolder
            End Get
        End Property
#End Region
#Region "OUFolder"
        Private _OUFolder As OUFolder
        Public Overrides ReadOnly Property OUFolder() As Providers.OUFolder
            Get
                If _OUFolder Is Nothing Then
                    _OUFolder = New OUFolder(Me)
                End If
                Return _OUFolder
            End Get
        End Property
#End Region
#Region "Note"
        Private _Note As Note
        Public Overrides ReadOnly Property Note() As Providers.Note
            Get
                If _Note Is Nothing Then
                    _Note = New Note(Me)
                End If
                Return _Note
            End Get
        End Property
#End Region
#Region "NoteType"
        Private _NoteType As NoteType
        Public Overrides ReadOnly Property NoteType() As Providers.NoteType
            Get
                If _NoteType Is Nothing Then
                    _NoteType = New NoteType(Me)
                End If
                Return _NoteType
            End Get
        End Property
#End Region
#Region "Customer"
        Private _Customer As Customer
        Public Overrides ReadOnly Property Customer() As Providers.Customer
            Get
                If _Customer Is Nothing Then
                    _Customer = New Customer(Me)
                End If
                Return _Customer
            End Get
        End Property
#End Region
#Region "Installation"
        Private _Installation As Installation
        Public Overrides ReadOnly Property Installation() As Providers.Installation
            Get
                If _Installation Is Nothing Then
                    _Installation = New Installation(Me)
                End If
                Return _Installation
            End Get
        End Property
#End Region
#Region "License"
        Private _License As License
        Public Overrides ReadOnly Property License() As Providers.License
            Get
                If _License Is Nothing Then
                    _License = New License(Me)
                End If
                Return _License
            End Get
        End Property
#End Region
#Region "LicenseModule"
        Private _LicenseModule As LicenseModule
        Public Overrides ReadOnly Property LicenseModule() As Providers.LicenseModule
            Get
                If _LicenseModule Is Nothing Then
                    _LicenseModule = New LicenseModule(Me)
                End If
                Return _LicenseModule
            End Get
        End Property
#End Region
#Region "LicenseLanguage"
        Private _LicenseLanguage As LicenseLanguage
        Public Overrides ReadOnly Property LicenseLanguage() As Providers.LicenseLanguage
            Get
                If _LicenseLanguage Is Nothing Then
                    _LicenseLanguage = New LicenseLanguage(Me)
                End If
                Return _LicenseLanguage
            End Get
        End Property
#End Region
#Region "Module"
        Private _Module As [Module]
        ''' <summary>
        ''' [Module] is bracketed because Module is a VB keyword.
        ''' </summary>
        Public Overrides ReadOnly Property [Module]() As Providers.Module
            Get
                If _Module Is Nothing Then
                    _Module = New [Module](Me)
                End If
                Return _Module
            End Get
        End Property
#End Region
#Region "WebServer"
        Private _WebServer As WebServer
        Public Overrides ReadOnly Property WebServer() As Providers.WebServer
            Get
                If _WebServer Is Nothing Then
                    _WebServer = New WebServer(Me)
                End If
                Return _WebServer
            End Get
        End Property
#End Region
#Region "Consultant"
        Private _Consultant As Consultant
        Public Overrides ReadOnly Property Consultant() As Providers.Consultant
            Get
                If _Consultant Is Nothing Then
                    _Consultant = New Consultant(Me)
                End If
                Return _Consultant
            End Get
        End Property
#End Region
#Region "AdsMessage"
        Private _AdsMessage As AdsMessage
        Public Overrides ReadOnly Property AdsMessage() As Providers.AdsMessage
            Get
                If _AdsMessage Is Nothing Then
                    _AdsMessage = New AdsMessage(Me)
                End If
                Return _AdsMessage
            End Get
        End Property
#End Region
#Region "Survey"
        Private _Survey As Survey
        Public Overrides ReadOnly Property Survey() As Providers.Survey
            Get
                If _Survey Is Nothing Then
                    _Survey = New Survey(Me)
                End If
                Return _Survey
            End Get
        End Property
#End Region
#Region "TemporaryLicense"
        Private _TemporaryLicense As TemporaryLicense
        Public Overrides ReadOnly Property TemporaryLicense() As Providers.TemporaryLicense
            Get
                If _TemporaryLicense Is Nothing Then
                    _TemporaryLicense = New TemporaryLicense(Me)
                End If
                Return _TemporaryLicense
            End Get
        End Property
#End Region
#Region "DiagnosticsLog"

#Region "LogException"
        Private _LogExceptionItem As LogExceptionItem
        ''' <summary>
        ''' This handler is separate from LogException in the log section further down: it returns
        ''' Providers.LogExceptionItem and has its own field.
        ''' </summary>
        Public Overrides ReadOnly Property LogExceptionItem() As Providers.LogExceptionItem
            Get
                If _LogExceptionItem Is Nothing Then
                    _LogExceptionItem = New LogExceptionItem(Me)
                End If
                Return _LogExceptionItem
            End Get
        End Property
#End Region

#End Region
#Region "ResultItem"
        Private _TestResultItem As TestResultItem
        Public Overrides ReadOnly Property TestResultItem() As Providers.TestResultItem
            Get
                If _TestResultItem Is Nothing Then
                    _TestResultItem = New TestResultItem(Me)
                End If
                Return _TestResultItem
            End Get
        End Property
#End Region
#Region "EnvironmentStatisticsItem"
        Private _EnvironmentStatisticsItem As EnvironmentStatisticsItem
        Public Overrides ReadOnly Property EnvironmentStatisticsItem() As Providers.EnvironmentStatisticsItem
            Get
                If _EnvironmentStatisticsItem Is Nothing Then
                    _EnvironmentStatisticsItem = New EnvironmentStatisticsItem(Me)
                End If
                Return _EnvironmentStatisticsItem
            End Get
        End Property
#End Region
#Region "LicenseManager"

#Region "Price"
        Private _Price As Price
        Public Overrides ReadOnly Property Price() As Providers.Price
            Get
                If _Price Is Nothing Then
                    _Price = New Price(Me)
                End If
                Return _Price
            End Get
        End Property
#End Region
#Region "UpgradeTimeSlot"
        Private _UpgradeTimeSlot As UpgradeTimeSlot
        Public Overrides ReadOnly Property UpgradeTimeSlot() As Providers.UpgradeTimeSlot
            Get
                If _UpgradeTimeSlot Is Nothing Then
                    _UpgradeTimeSlot = New UpgradeTimeSlot(Me)
                End If
                Return _UpgradeTimeSlot
            End Get
        End Property
#End Region
#Region "CustomerUpgrade"
        Private _CustomerUpgrade As CustomerUpgrade
        Public Overrides ReadOnly Property CustomerUpgrade() As Providers.CustomerUpgrade
            Get
                If _CustomerUpgrade Is Nothing Then
                    _CustomerUpgrade = New CustomerUpgrade(Me)
                End If
                Return _CustomerUpgrade
            End Get
        End Property
#End Region
#Region "Country"
        ''' <summary>
        ''' The field and the constructor name the LicenseManager namespace in full. A second
        ''' handler, Country for the address book, is declared further down with its own field,
        ''' _Country.
        ''' </summary>
        Private _LicenseManager_Country As Providers.LicenseManager.Country
        Public Overrides ReadOnly Property LicenseManager_Country() As Providers.LicenseManager.Country
            Get
                If _LicenseManager_Country Is Nothing Then
                    ' The constructor gets provider:=Me, and the object is stored in a field typed
                    ' as the Providers.LicenseManager base.
                    _LicenseManager_Country = New GartaNia.Fundamentals.Model.Providers.Database.LicenseManager.Country(provider:=Me)
                End If
                Return _LicenseManager_Country
            End Get
        End Property
#End Region
#End Region
#Region "Version"
        Private _Version As Version
        Public Overrides ReadOnly Property Version() As Providers.Version
            Get
                If _Version Is Nothing Then
                    _Version = New Version(Me)
                End If
                Return _Version
            End Get
        End Property
#End Region
#Region "Report"
        Private _Report As Report
        Public Overrides ReadOnly Property Report() As Providers.Report
            Get
                If _Report Is Nothing Then
                    _Report = New Report(Me)
                End If
                Return _Report
            End Get
        End Property
#End Region
#Region "ReportCustomer"
        Private _ReportCustomer As ReportCustomer
        Public Overrides ReadOnly Property ReportCustomer() As Providers.ReportCustomer
            Get
                If _ReportCustomer Is Nothing Then
                    _ReportCustomer = New ReportCustomer(Me)
                End If
                Return _ReportCustomer
            End Get
        End Property
#End Region
#Region "ReportVersion"
        Private _ReportVersion As ReportVersion
        Public Overrides ReadOnly Property ReportVersion() As Providers.ReportVersion
            Get
                If _ReportVersion Is Nothing Then
                    _ReportVersion = New ReportVersion(Me)
                End If
                Return _ReportVersion
            End Get
        End Property
#End Region
#Region "ReportDownloadsLog"
        Private _ReportDownloadsLog As ReportDownloadsLog
        Public Overrides ReadOnly Property ReportDownloadsLog() As Providers.ReportDownloadsLog
            Get
                If _ReportDownloadsLog Is Nothing Then
                    _ReportDownloadsLog = New ReportDownloadsLog(Me)
                End If
                Return _ReportDownloadsLog
            End Get
        End Property
#End Region
#Region "MapOverlay"
        Private _MapOverlay As MapOverlay
        Public Overrides ReadOnly Property MapOverlay() As Providers.MapOverlay
            Get
                If _MapOverlay Is Nothing Then
                    _MapOverlay = New MapOverlay(Me)
                End If
                Return _MapOverlay
            End Get
        End Property
#End Region
#Region "FormFolder"
        Private _FormFolder As FormFolder
        Public Overrides ReadOnly Property FormFolder() As Providers.FormFolder
            Get
                If _FormFolder Is Nothing Then
                    _FormFolder = New FormFolder(Me)
                End If
                Return _FormFolder
            End Get
        End Property
#End Region
#Region "FormData"
        Private _FormData As FormData
        Public Overrides ReadOnly Property FormData As Providers.FormData
            Get
                If _FormData Is Nothing Then
                    _FormData = New FormData(Me)
                End If
                Return _FormData
            End Get
        End Property
#End Region
#Region "SQLView"
        Private _SQLView As SQLView
        Public Overrides ReadOnly Property SQLView As Providers.SQLView
            Get
                If _SQLView Is Nothing Then
                    _SQLView = New SQLView(Me)
                End If
                Return _SQLView
            End Get
        End Property
#End Region
#Region "NextFormCriteria"
        Private _NextFormCriteria As Database.MetaForms.NextFormCriteria
        Public Overrides ReadOnly Property NextFormCriteria() As Providers.MetaForms.NextFormCriteria
            Get
                If _NextFormCriteria Is Nothing Then
                    _NextFormCriteria = New Database.MetaForms.NextFormCriteria(Me)
                End If
                Return _NextFormCriteria
            End Get
        End Property
#End Region
#Region "AddressFormat"
        Private _AddressFormat As AddressFormat
        Public Overrides ReadOnly Property AddressFormat() As Providers.AddressBook.AddressFormat
            Get
                If _AddressFormat Is Nothing Then
                    _AddressFormat = New AddressFormat(Me)
                End If
                Return _AddressFormat
            End Get
        End Property
#End Region
#Region "AddressFormatCountry"
        Private _AddressFormatCountry As AddressFormatCountry
        Public Overrides ReadOnly Property AddressFormatCountry() As Providers.AddressBook.AddressFormatCountry
            Get
                If _AddressFormatCountry Is Nothing Then
                    _AddressFormatCountry = New AddressFormatCountry(Me)
                End If
                Return _AddressFormatCountry
            End Get
        End Property
#End Region
#Region "Country"
        Private _Country As Country
        ''' <summary>
        ''' This address-book Country returns Providers.AddressBook.Country and is independent of
        ''' LicenseManager_Country above.
        ''' </summary>
        Public Overrides ReadOnly Property Country() As Providers.AddressBook.Country
            Get
                If _Country Is Nothing Then
                    _Country = New Country(Me)
                End If
                Return _Country
            End Get
        End Property
#End Region
#Region "CountryAlias"
        Private _CountryAlias As CountryAlias
        Public Overrides ReadOnly Property CountryAlias() As Providers.AddressBook.CountryAlias
            Get
                If _CountryAlias Is Nothing Then
                    _CountryAlias = New CountryAlias(Me)
                End If
                Return _CountryAlias
            End Get
        End Property
#End Region
#Region "TelleRaAddressBook"
        Private _TelleRaAddressBook As TelleRaAddressBook
        Public Overrides ReadOnly Property TelleRaAddressBook() As Providers.AddressBook.TelleRaAddressBook
            Get
                If _TelleRaAddressBook Is Nothing Then
                    _TelleRaAddressBook = New TelleRaAddressBook(Me)
                End If
                Return _TelleRaAddressBook
            End Get
        End Property
#End Region
#Region "TabItem"
        Private _TabItem As TabItem
        Public Overrides ReadOnly Property TabItem() As Providers.Designer.TabItem
            Get
                If _TabItem Is Nothing Then
                    _TabItem = New TabItem(Me)
                End If
                Return _TabItem
            End Get
        End Property
#End Region
#Region "XamlControl"
        Private _XamlControl As XamlControl
        Public Overrides ReadOnly Property XamlControl() As Providers.Designer.XamlControl
            Get
                If _XamlControl Is Nothing Then
                    _XamlControl = New XamlControl(Me)
                End If
                Return _XamlControl
            End Get
        End Property
#End Region
#Region "UserDefinedMenu"
        ''' <summary>
        ''' The field is base-typed; the object is built through the Menu.UserDefinedMenu name, and
        ''' the same holds for UserDefinedMenuItem below.
        ''' </summary>
        Private _UserDefinedMenu As Providers.Menu.UserDefinedMenu
        Public Overrides ReadOnly Property UserDefinedMenu() As Providers.Menu.UserDefinedMenu
            Get
                If _UserDefinedMenu Is Nothing Then
                    _UserDefinedMenu = New Menu.UserDefinedMenu(Me)
                End If
                Return _UserDefinedMenu
            End Get
        End Property
#End Region
#Region "UserDefinedMenuItem"
        Private _UserDefinedMenuItem As Providers.Menu.UserDefinedMenuItem
        Public Overrides ReadOnly Property UserDefinedMenuItem() As Providers.Menu.UserDefinedMenuItem
            Get
                If _UserDefinedMenuItem Is Nothing Then
                    _UserDefinedMenuItem = New Menu.UserDefinedMenuItem(Me)
                End If
                Return _UserDefinedMenuItem
            End Get
        End Property
#End Region
#Region "Nodes"

#Region "NodeBase"
        ''' <summary>
        ''' The field uses the Providers.Nodes base type for the NodeBase object built below.
        ''' </summary>
        Private _NodeBase As Providers.Nodes.NodeBase
        Public Overrides ReadOnly Property NodeBase() As Providers.Nodes.NodeBase
            Get
                If _NodeBase Is Nothing Then
                    _NodeBase = New NodeBase(Me)
                End If
                Return _NodeBase
            End Get
        End Property
#End Region

#End Region
#Region "TaskList"
        Private _TaskList As TaskList
        Public Overrides ReadOnly Property TaskList() As Providers.TaskList
            Get
                If _TaskList Is Nothing Then
                    _TaskList = New TaskList(Me)
                End If
                Return _TaskList
            End Get
        End Property
#End Region
#Region "FileStatusProperty"
        Private _FileStatusProperty As FileStatusProperty
        Public Overrides ReadOnly Property FileStatusProperty() As Providers.FileStatusProperty
            Get
                If _FileStatusProperty Is Nothing Then
                    _FileStatusProperty = New FileStatusProperty(Me)
                End If
                Return _FileStatusProperty
            End Get
        End Property
#End Region
#Region "FileStatusPropertyFileStatus"
        Private _FileStatusPropertyFileStatus As FileStatusPropertyFileStatus
        Public Overrides ReadOnly Property FileStatusPropertyFileStatus() As Providers.FileStatusPropertyFileStatus
            Get
                If _FileStatusPropertyFileStatus Is Nothing Then
                    _FileStatusPropertyFileStatus = New FileStatusPropertyFileStatus(Me)
                End If
                Return _FileStatusPropertyFileStatus
            End Get
        End Property
#End Region
#Region "MailList"

#Region "MailListType"
        ''' <summary>
        ''' Database.MailList is named explicitly in the constructor, and the field uses the
        ''' Providers.MailList base type, as do its two neighbours.
        ''' </summary>
        Private _MailListType As Providers.MailList.MailListType
        Public Overrides ReadOnly Property MailListType() As Providers.MailList.MailListType
            Get
                If _MailListType Is Nothing Then
                    _MailListType = New Database.MailList.MailListType(Me)
                End If
                Return _MailListType
            End Get
        End Property
#End Region
#Region "DocumentMailList"
        Private _DocumentMailList As Providers.MailList.DocumentMailList
        Public Overrides ReadOnly Property DocumentMailList() As Providers.MailList.DocumentMailList
            Get
                If _DocumentMailList Is Nothing Then
                    _DocumentMailList = New Database.MailList.DocumentMailList(Me)
                End If
                Return _DocumentMailList
            End Get
        End Property
#End Region

#Region "DocumentMailListPart"
        Private _DocumentMailListPart As Providers.MailList.DocumentMailListPart
        Public Overrides ReadOnly Property DocumentMailListPart() As Providers.MailList.DocumentMailListPart
            Get
                If _DocumentMailListPart Is Nothing Then
                    _DocumentMailListPart = New Database.MailList.DocumentMailListPart(Me)
                End If
                Return _DocumentMailListPart
            End Get
        End Property
#End Region

#End Region
#Region "dtSearchNoiseList"
        Private _DtSearchNoiseList As DtSearchNoiseList
        Public Overrides ReadOnly Property DtSearchNoiseList As Providers.DtSearchNoiseList
            Get
                If _DtSearchNoiseList Is Nothing Then
                    _DtSearchNoiseList = New DtSearchNoiseList(Me)
                End If
                Return _DtSearchNoiseList
            End Get
        End Property
#End Region
#Region "DtSearchLog"
        Private _DtSearchLog As DtSearchLog
        Public Overrides ReadOnly Property DtSearchLog As Providers.DtSearchLog
            Get
                If _DtSearchLog Is Nothing Then
                    _DtSearchLog = New DtSearchLog(Me)
                End If
                Return _DtSearchLog
            End Get
        End Property
#End Region
#Region "DtSearchHelper"
        Private _DtSearchHelper As dtSearchHelper
        ''' <summary>
        ''' The field _DtSearchHelper, the type dtSearchHelper and the property dtSearchHelper
        ''' differ only in case. VB identifiers are case-insensitive, so the property and its
        ''' backing field still pair up as usual.
        ''' </summary>
        Public Overrides ReadOnly Property dtSearchHelper() As Providers.dtSearchHelper
            Get
                If _DtSearchHelper Is Nothing Then
                    _DtSearchHelper = New dtSearchHelper(Me)
                End If
                Return _DtSearchHelper
            End Get
        End Property
#End Region
#Region "CustomSendTo"
        Private _CustomSendTo As CustomSendTo
        Public Overrides ReadOnly Property CustomSendTo() As Providers.CustomSendTo
            Get
                If _CustomSendTo Is Nothing Then
                    _CustomSendTo = New CustomSendTo(Me)
                End If
                Return _CustomSendTo
            End Get
        End Property
#End Region
#Region "CustomTimePeriod"
        Private _CustomTimePeriod As CustomTimePeriod
        Public Overrides ReadOnly Property CustomTimePeriod() As Providers.CustomTimePeriod
            Get
                If _CustomTimePeriod Is Nothing Then
                    _CustomTimePeriod = New CustomTimePeriod(Me)
                End If
                Return _CustomTimePeriod
            End Get
        End Property

#End Region
#Region "AutomaticDiscardingCode"
        Private _AutomaticDiscardingCode As AutomaticDiscardingCode
        Public Overrides ReadOnly Property AutomaticDiscardingCode As Providers.AutomaticDiscardingCode
            Get
                If _AutomaticDiscardingCode Is Nothing Then
                    _AutomaticDiscardingCode = New AutomaticDiscardingCode(Me)
                End If
                Return _AutomaticDiscardingCode
            End Get
        End Property
#End Region
#Region "DBUpdateTrack"
        Private _DBUpdateTrack As DBUpdateTrack
        Public Overrides ReadOnly Property DBUpdateTrack As Providers.DBUpdateTrack
            Get
                If _DBUpdateTrack Is Nothing Then
                    _DBUpdateTrack = New DBUpdateTrack(Me)
                End If
                Return _DBUpdateTrack
            End Get
        End Property
#End Region
#Region "MetaForms Skin"
        Private _MetaForms_Skin As MetaFormSkin
        Public Overrides ReadOnly Property MetaForms_Skin() As Providers.MetaFormSkin
            Get
                If _MetaForms_Skin Is Nothing Then
                    _MetaForms_Skin = New MetaFormSkin(Me)
                End If
                Return _MetaForms_Skin
            End Get
        End Property
#End Region
#Region "Workflow"

#Region "Workflow"
        Private _Workflow As Workflow
        Public Overrides ReadOnly Property Workflow As Providers.Workflow
            Get
                If _Workflow Is Nothing Then
                    ' The workflow handlers in this region pass provider:=Me by name; this binds
                    ' the same way as the positional Me used elsewhere.
                    _Workflow = New Workflow(provider:=Me)
                End If
                Return _Workflow
            End Get
        End Property
#End Region
#Region "WorkflowVersion"
        Private _WorkflowVersion As WorkflowVersion
        Public Overrides ReadOnly Property WorkflowVersion As Providers.WorkflowVersion
            Get
                If _WorkflowVersion Is Nothing Then
                    _WorkflowVersion = New WorkflowVersion(provider:=Me)
                End If
                Return _WorkflowVersion
            End Get
        End Property
#End Region
#Region "WorkflowVersionMethod"
        Private _WorkflowVersionMethod As WorkflowVersionMethod
        Public Overrides ReadOnly Property WorkflowVersionMethod As Providers.WorkflowVersionMethod
            Get
                If _WorkflowVersionMethod Is Nothing Then
                    _WorkflowVersionMethod = New WorkflowVersionMethod(provider:=Me)
                End If
                Return _WorkflowVersionMethod
            End Get
        End Property
#End Region
#Region "WorkflowVersionProperty"
        Private _WorkflowVersionProperty As WorkflowVersionProperty
        Public Overrides ReadOnly Property WorkflowVersionProperty As Providers.WorkflowVersionProperty
            Get
                If _WorkflowVersionProperty Is Nothing Then
                    _WorkflowVersionProperty = New WorkflowVersionProperty(provider:=Me)
                End If
                Return _WorkflowVersionProperty
            End Get
        End Property
#End Region
#Region "WorkflowInstance"
        Private _WorkflowInstance As WorkflowInstance
        Public Overrides ReadOnly Property WorkflowInstance As Providers.WorkflowInstance
            Get
                If _WorkflowInstance Is Nothing Then
                    _WorkflowInstance = New WorkflowInstance(provider:=Me)
                End If
                Return _WorkflowInstance
            End Get
        End Property
#End Region
#Region "WorkflowInstanceNode"
        Private _WorkflowInstanceNode As WorkflowInstanceNode
        Public Overrides ReadOnly Property WorkflowInstanceNode As Providers.WorkflowInstanceNode
            Get
                If _WorkflowInstanceNode Is Nothing Then
                    _WorkflowInstanceNode = New WorkflowInstanceNode(provider:=Me)
                End If
                Return _WorkflowInstanceNode
            End Get
        End Property
#End Region
#End Region
#Region "SystemEvent"
        Private _SystemEvent As SystemEvent
        Public Overrides ReadOnly Property SystemEvent As Providers.SystemEvent
            Get
                If _SystemEvent Is Nothing Then
                    _SystemEvent = New SystemEvent(Me)
                End If
                Return _SystemEvent
            End Get
        End Property
#End Region
#Region "WorkflowSystemEvent"
        Private _WorkflowSystemEvent As WorkflowSystemEvent
        Public Overrides ReadOnly Property WorkflowSystemEvent As Providers.WorkflowSystemEvent
            Get
                If _WorkflowSystemEvent Is Nothing Then
                    _WorkflowSystemEvent = New WorkflowSystemEvent(Me)
                End If
                Return _WorkflowSystemEvent
            End Get
        End Property
#End Region
#Region "DocumentShortCut"
        Private _DocumentShortCut As DocumentShortCut
        Public Overrides ReadOnly Property DocumentShortCut As Providers.DocumentShortCut
            Get
                If _DocumentShortCut Is Nothing Then
                    _DocumentShortCut = New DocumentShortCut(Me)
                End If
                Return _DocumentShortCut
            End Get
        End Property
#End Region
#Region "Workflow Responsible"

#Region "WorkflowTracking"
        Private _WorkflowTracking As WorkflowTracking
        Public Overrides ReadOnly Property WorkflowTracking As Providers.WorkflowTracking
            Get
                If _WorkflowTracking Is Nothing Then
                    _WorkflowTracking = New WorkflowTracking(Me)
                End If
                Return _WorkflowTracking
            End Get
        End Property
#End Region
#Region "WorkflowAccess"
        Private _WorkflowAccess As WorkflowAccess
        Public Overrides ReadOnly Property WorkflowAccess As Providers.WorkflowAccess
            Get
                If _WorkflowAccess Is Nothing Then
                    _WorkflowAccess = New WorkflowAccess(Me)
                End If
                Return _WorkflowAccess
            End Get
        End Property
#End Region
#Region "WorkflowExternalSiteRelation"
        Private _WorkflowExternalSiteRelation As WorkflowExternalSiteRelation
        Public Overrides ReadOnly Property WorkflowExternalSiteRelation As Providers.WorkflowExternalSiteRelation
            Get
                If _WorkflowExternalSiteRelation Is Nothing Then
                    _WorkflowExternalSiteRelation = New WorkflowExternalSiteRelation(Me)
                End If
                Return _WorkflowExternalSiteRelation
            End Get
        End Property
#End Region
#End Region
#Region "ZipCode"
        Private _ZipCode As ZipCode
        Public Overrides ReadOnly Property ZipCode() As Providers.AddressBook.ZipCode
            Get
                If _ZipCode Is Nothing Then
                    _ZipCode = New ZipCode(Me)
                End If
                Return _ZipCode
            End Get
        End Property
#End Region
#Region "ContactPosition"
        Private _ContactPosition As ContactPosition
        Public Overrides ReadOnly Property ContactPosition() As Providers.AddressBook.ContactPosition
            Get
                If _ContactPosition Is Nothing Then
                    _ContactPosition = New ContactPosition(Me)
                End If
                Return _ContactPosition
            End Get
        End Property
#End Region
#Region "LogEntry"
        Private _LogEntry As LogEntry
        Public Overrides ReadOnly Property LogEntry() As Providers.Log.LogEntry
            Get
                If _LogEntry Is Nothing Then
                    _LogEntry = New LogEntry(Me)
                End If
                Return _LogEntry
            End Get
        End Property
#End Region
#Region "LogMerge"
        Private _LogMerge As LogMerge
        Public Overrides ReadOnly Property LogMerge() As Providers.Log.LogMerge
            Get
                If _LogMerge Is Nothing Then
                    _LogMerge = New LogMerge(Me)
                End If
                Return _LogMerge
            End Get
        End Property
#End Region
#Region "LogException"
        Private _LogException As LogException
        ''' <summary>
        ''' Returns Providers.Log.LogException and is separate from LogExceptionItem above, with its
        ''' own field.
        ''' </summary>
        Public Overrides ReadOnly Property LogException() As Providers.Log.LogException
            Get
                If _LogException Is Nothing Then
                    _LogException = New LogException(Me)
                End If
                Return _LogException
            End Get
        End Property
#End Region
#Region "PermissionLogEntry"
        Private _PermissionLogEntry As PermissionLogEntry
        Public Overrides ReadOnly Property PermissionLogEntry() As Providers.Log.PermissionLogEntry
            Get
                If _PermissionLogEntry Is Nothing Then
                    _PermissionLogEntry = New PermissionLogEntry(Me)
                End If
                Return _PermissionLogEntry
            End Get
        End Property
#End Region
#Region "ModificationLog"
        Private _ModificationLog As ModificationLog
        Public Overrides ReadOnly Property ModificationLog() As Providers.Log.ModificationLog
            Get
                If _ModificationLog Is Nothing Then
                    _ModificationLog = New ModificationLog(Me)
                End If
                Return _ModificationLog
            End Get
        End Property
#End Region
#Region "OfflineModificationLog"
        Private _OfflineModificationLog As OfflineModificationLog
        Public Overrides ReadOnly Property OfflineModificationLog() As Providers.Log.OfflineModificationLog
            Get
                If _OfflineModificationLog Is Nothing Then
                    _OfflineModificationLog = New OfflineModificationLog(Me)
                End If
                Return _OfflineModificationLog
            End Get
        End Property
#End Region
#Region "ContactExclusion"
        Private _ContactExclusion As ContactExclusion
        Public Overrides ReadOnly Property ContactExclusion() As Providers.AddressBook.ContactExclusion
            Get
                If _ContactExclusion Is Nothing Then
                    _ContactExclusion = New ContactExclusion(Me)
                End If
                Return _ContactExclusion
            End Get
        End Property
#End Region
#Region "ExternalPublish"

#Region "ExternalPublishSite"
        Private _ExternalPublishSite As ExternalPublishSite
        Public Overrides ReadOnly Property ExternalPublishSite() As Providers.ExternalPublish.ExternalPublishSite
            Get
                If _ExternalPublishSite Is Nothing Then
                    _ExternalPublishSite = New ExternalPublishSite(Me)
                End If
                Return _ExternalPublishSite
            End Get
        End Property
#End Region
#Region "ExternalPublishedElement"
        Private _ExternalPublishedElement As ExternalPublishedElement
        Public Overrides ReadOnly Property ExternalPublishedElement() As Providers.ExternalPublish.ExternalPublishedElement
            Get
                If _ExternalPublishedElement Is Nothing Then
                    _ExternalPublishedElement = New ExternalPublishedElement(Me)
                End If
                Return _ExternalPublishedElement
            End Get
        End Property
#End Region
#Region "SearchQuery"
        Private _SearchQuery As SearchQuery
        Public Overrides ReadOnly Property SearchQuery() As Providers.ExternalPublish.SearchQuery
            Get
                If _SearchQuery Is Nothing Then
                    _SearchQuery = New SearchQuery(Me)
                End If
                Return _SearchQuery
            End Get
        End Property
#End Region

#End Region
#Region "DocumentsAndFiles"

#Region "FileReportObject"
        Private _FileReportObject As GartaNia.Fundamentals.Model.Providers.Database.DocumentsAndFiles.FileReportObject
        Public Overrides ReadOnly Property FileReportObject As Providers.DocumentsAndFiles.FileReportObject
            Get
                If _FileReportObject Is Nothing Then
                    ' Handlers in the DocumentsAndFiles region are named by their full namespace
                    ' for both the field and the constructor.
                    _FileReportObject = New GartaNia.Fundamentals.Model.Providers.Database.DocumentsAndFiles.FileReportObject(Provider:=Me)
                End If
                Return _FileReportObject
            End Get
        End Property
#End Region

#Region "FileRolloutHistory"
        Private _FileRolloutHistory As GartaNia.Fundamentals.Model.Providers.Database.DocumentsAndFiles.FileRolloutHistory
        Public Overrides ReadOnly Property FileRolloutHistory As Providers.DocumentsAndFiles.FileRolloutHistory
            Get
                If _FileRolloutHistory Is Nothing Then
                    _FileRolloutHistory = New GartaNia.Fundamentals.Model.Providers.Database.DocumentsAndFiles.FileRolloutHistory(Provider:=Me)
                End If
                Return _FileRolloutHistory
            End Get
        End Property
#End Region

#End Region
#Region "Shortcut"
        Private _Shortcut As GartaNia.Fundamentals.Model.Providers.Database.Shortcut.Shortcut
        Public Overrides ReadOnly Property Shortcut As Providers.Shortcut.Shortcut
            Get
                If _Shortcut Is Nothing Then
                    _Shortcut = New GartaNia.Fundamentals.Model.Providers.Database.Shortcut.Shortcut(Provider:=Me)
                End If
                Return _Shortcut
            End Get
        End Property
#End Region
#Region "ContextMenu"
        ''' <summary>
        ''' No field backs this property. Every read throws NotImplementedException, so nothing is
        ''' created or cached.
        ''' </summary>
        Public Overrides ReadOnly Property ContextMenu As Providers.Menu.ContextMenu
            Get
                Throw New NotImplementedException
            End Get
        End Property
#End Region
#Region "Email"

#Region "Email"
        Private _Email As GartaNia.Fundamentals.Model.Providers.Database.Email.Email
        Public Overrides ReadOnly Property Email As Providers.Email.Email
            Get
                If _Email Is Nothing Then
                    _Email = New GartaNia.Fundamentals.Model.Providers.Database.Email.Email(Provider:=Me)
                End If
                Return _Email
            End Get
        End Property
#End Region
#Region "EmailMessage"
        Private _EmailMessage As GartaNia.Fundamentals.Model.Providers.Database.Email.EmailMessage
        Public Overrides ReadOnly Property EmailMessage As Providers.Email.EmailMessage
            Get
                If _EmailMessage Is Nothing Then
                    _EmailMessage = New GartaNia.Fundamentals.Model.Providers.Database.Email.EmailMessage(Provider:=Me)
                End If
                Return _EmailMessage
            End Get
        End Property
#End Region

#End Region
#Region "ExternalPublishNode"
        Private _ExternalPublishNode As ExternalPublishNode
        Public Overrides ReadOnly Property ExternalPublishNode As Providers.ExternalPublish.ExternalPublishNode
            Get
                If _ExternalPublishNode Is Nothing Then
                    _ExternalPublishNode = New ExternalPublishNode(Me)
                End If
                Return _ExternalPublishNode
            End Get
        End Property
#End Region
#Region "CopyCutPaste"

#Region "CopyCutPasteCommand"
        ''' <summary>
        ''' Like ContextMenu, every read throws NotImplementedException. The two handlers that
        ''' follow in this region are built normally.
        ''' </summary>
        Public Overrides ReadOnly Property CopyCutPasteCommand As Providers.CopyCutPaste.Command
            Get
                Throw New NotImplementedException
            End Get
        End Property
#End Region
#Region "CopyCutPasteObjectIdent"
        ''' <summary>
        ''' _ObjectIdent backs CopyCutPasteObjectIdent; the field name leaves out the CopyCutPaste
        ''' prefix, as _ObjectsInfo does below.
        ''' </summary>
        Private _ObjectIdent As GartaNia.Fundamentals.Model.Providers.Database.CopyCutPaste.ObjectIdent
        Public Overrides ReadOnly Property CopyCutPasteObjectIdent As Providers.CopyCutPaste.ObjectIdent
            Get
                If _ObjectIdent Is Nothing Then
                    _ObjectIdent = New GartaNia.Fundamentals.Model.Providers.Database.CopyCutPaste.ObjectIdent(Provider:=Me)
                End If
                Return _ObjectIdent
            End Get
        End Property
#End Region
#Region "CopyCutPasteObjectsInfo"
        Private _ObjectsInfo As GartaNia.Fundamentals.Model.Providers.Database.CopyCutPaste.ObjectsInfo
        Public Overrides ReadOnly Property CopyCutPasteObjectsInfo As Providers.CopyCutPaste.ObjectsInfo
            Get
                If _ObjectsInfo Is Nothing Then
                    ' Passed as provider:=Me, where the neighbouring handler uses Provider:=Me; VB
                    ' treats the two the same.
                    _ObjectsInfo = New GartaNia.Fundamentals.Model.Providers.Database.CopyCutPaste.ObjectsInfo(provider:=Me)
                End If
                Return _ObjectsInfo
            End Get
        End Property
#End Region

#End Region
#Region "Favourites"

#Region "FavouriteFolder"
        Private _FavouriteFolder As GartaNia.Fundamentals.Model.Providers.Database.Favourites.FavouriteFolder
        Public Overrides ReadOnly Property FavouriteFolder As Providers.Favourites.FavouriteFolder
            Get
                If _FavouriteFolder Is Nothing Then
                    _FavouriteFolder = New GartaNia.Fundamentals.Model.Providers.Database.Favourites.FavouriteFolder(Provider:=Me)
                End If
                Return _FavouriteFolder
            End Get
        End Property
#End Region
#Region "FavouriteContent"
        Private _FavouriteContent As GartaNia.Fundamentals.Model.Providers.Database.Favourites.FavouriteContent
        Public Overrides ReadOnly Property FavouriteContent As Providers.Favourites.FavouriteContent
            Get
                If _FavouriteContent Is Nothing Then
                    _FavouriteContent = New GartaNia.Fundamentals.Model.Providers.Database.Favourites.FavouriteContent(Provider:=Me)
                End If
                Return _FavouriteContent
            End Get
        End Property
#End Region
#Region "FavouriteTab"
        Private _FavouriteTab As GartaNia.Fundamentals.Model.Providers.Database.Favourites.FavouriteTab
        Public Overrides ReadOnly Property FavouriteTab As Providers.Favourites.FavouriteTab
            Get
                If _FavouriteTab Is Nothing Then
                    _FavouriteTab = New GartaNia.Fundamentals.Model.Providers.Database.Favourites.FavouriteTab(Provider:=Me)
                End If
                Return _FavouriteTab
            End Get
        End Property
#End Region
#Region "FavouriteTemplate"
        Private _FavouriteTemplate As GartaNia.Fundamentals.Model.Providers.Database.Favourites.FavouriteTemplate
        Public Overrides ReadOnly Property FavouriteTemplate As Providers.Favourites.FavouriteTemplate
            Get
                If _FavouriteTemplate Is Nothing Then
                    _FavouriteTemplate = New GartaNia.Fundamentals.Model.Providers.Database.Favourites.FavouriteTemplate(Provider:=Me)
                End If
                Return _FavouriteTemplate
            End Get
        End Property
#End Region
#End Region
#Region "Integration"
#Region "AutomaticFileCreation"
        Private _AutomaticFileCreation As GartaNia.Fundamentals.Model.Providers.Database.Integration.AutomaticFileCreation
        Public Overrides ReadOnly Property AutomaticFileCreation As Providers.Integration.AutomaticFileCreation
            Get
                If _AutomaticFileCreation Is Nothing Then
                    _AutomaticFileCreation = New GartaNia.Fundamentals.Model.Providers.Database.Integration.AutomaticFileCreation(Provider:=Me)
                End If
                Return _AutomaticFileCreation
            End Get
        End Property
#End Region
#End Region
#Region "Web"
#Region "WebSite"
        Private _WebSite As GartaNia.Fundamentals.Model.Providers.Database.Web.WebSite
        Public Overrides ReadOnly Property WebSite As Providers.Web.WebSite
            Get
                If _WebSite Is Nothing Then
                    _WebSite = New GartaNia.Fundamentals.Model.Providers.Database.Web.WebSite(Provider:=Me)
                End If
                Return _WebSite
            End Get
        End Property
#End Region
#Region "WebSiteThemeLayout"
        Private _WebSiteThemeLayout As GartaNia.Fundamentals.Model.Providers.Database.Web.WebSiteThemeLayout
        Public Overrides ReadOnly Property WebSiteThemeLayout As Providers.Web.WebSiteThemeLayout
            Get
                If _WebSiteThemeLayout Is Nothing Then
                    _WebSiteThemeLayout = New GartaNia.Fundamentals.Model.Providers.Database.Web.WebSiteThemeLayout(Provider:=Me)
                End If
                Return _WebSiteThemeLayout
            End Get
        End Property
#End Region
#Region "WebSiteTheme"
        Private _WebSiteTheme As GartaNia.Fundamentals.Model.Providers.Database.Web.WebSiteTheme
        Public Overrides ReadOnly Property WebSiteTheme As Providers.Web.WebSiteTheme
            Get
                If _WebSiteTheme Is Nothing Then
                    _WebSiteTheme = New GartaNia.Fundamentals.Model.Providers.Database.Web.WebSiteTheme(Provider:=Me)
                End If
                Return _WebSiteTheme
            End Get
        End Property
#End Region
#Region "WebSiteThemeFontFamily"
        Private _WebSiteThemeFontFamily As GartaNia.Fundamentals.Model.Providers.Database.Web.WebSiteThemeFontFamily
        Public Overrides ReadOnly Property WebSiteThemeFontFamily As Providers.Web.WebSiteThemeFontFamily
            Get
                If _WebSiteThemeFontFamily Is Nothing Then
                    _WebSiteThemeFontFamily = New GartaNia.Fundamentals.Model.Providers.Database.Web.WebSiteThemeFontFamily(Provider:=Me)
                End If
                Return _WebSiteThemeFontFamily
            End Get
        End Property
#End Region
#Region "WebSiteThemeBackgroundImage"
        Private _WebSiteThemeBackgroundImage As GartaNia.Fundamentals.Model.Providers.Database.Web.WebSiteThemeBackgroundImage
        Public Overrides ReadOnly Property WebSiteThemeBackgroundImage As Providers.Web.WebSiteThemeBackgroundImage
            Get
                If _WebSiteThemeBackgroundImage Is Nothing Then
                    _WebSiteThemeBackgroundImage = New GartaNia.Fundamentals.Model.Providers.Database.Web.WebSiteThemeBackgroundImage(Provider:=Me)
                End If
                Return _WebSiteThemeBackgroundImage
            End Get
        End Property
#End Region
#Region "WebSiteThemePopular"
        Private _WebSiteThemePopular As GartaNia.Fundamentals.Model.Providers.Database.Web.WebSiteThemePopular
        Public Overrides ReadOnly Property WebSiteThemePopular As Providers.Web.WebSiteThemePopular
            Get
                If _WebSiteThemePopular Is Nothing Then
                    _WebSiteThemePopular = New GartaNia.Fundamentals.Model.Providers.Database.Web.WebSiteThemePopular(Provider:=Me)
                End If
                Return _WebSiteThemePopular
            End Get
        End Property
#End Region
#Region "WebPartDesign"
        Private _WebPartDesign As GartaNia.Fundamentals.Model.Providers.Database.Web.WebPartDesign
        Public Overrides ReadOnly Property WebPartDesign As Providers.Web.WebPartDesign
            Get
                If _WebPartDesign Is Nothing Then
                    _WebPartDesign = New GartaNia.Fundamentals.Model.Providers.Database.Web.WebPartDesign(Provider:=Me)
                End If
                Return _WebPartDesign
            End Get
        End Property
#End Region
#Region "WebPartAreaDesign"
        Private _WebPartAreaDesign As GartaNia.Fundamentals.Model.Providers.Database.Web.WebPartAreaDesign
        Public Overrides ReadOnly Property WebPartAreaDesign As Providers.Web.WebPartAreaDesign
            Get
                If _WebPartAreaDesign Is Nothing Then
                    _WebPartAreaDesign = New GartaNia.Fundamentals.Model.Providers.Database.Web.WebPartAreaDesign(Provider:=Me)
                End If
                Return _WebPartAreaDesign
            End Get
        End Property
#End Region
#Region "WebPartAreaSideDesign"
        Private _WebPartAreaSideDesign As GartaNia.Fundamentals.Model.Providers.Database.Web.WebPartAreaSideDesign
        Public Overrides ReadOnly Property WebPartAreaSideDesign As Providers.Web.WebPartAreaSideDesign
            Get
                If _WebPartAreaSideDesign Is Nothing Then
                    _WebPartAreaSideDesign = New GartaNia.Fundamentals.Model.Providers.Database.Web.WebPartAreaSideDesign(Provider:=Me)
                End If
                Return _WebPartAreaSideDesign
            End Get
        End Property
#End Region
#Region "WebFolder"
        Private _WebFolder As GartaNia.Fundamentals.Model.Providers.Database.Web.WebFolder
        Public Overrides ReadOnly Property WebFolder As Providers.Web.WebFolder
            Get
                If _WebFolder Is Nothing Then
                    _WebFolder = New GartaNia.Fundamentals.Model.Providers.Database.Web.WebFolder(Provider:=Me)
                End If
                Return _WebFolder
            End Get
        End Property
#End Region
#Region "WebFile"
        Private _WebFile As GartaNia.Fundamentals.Model.Providers.Database.Web.WebFile
        Public Overrides ReadOnly Property WebFile As Providers.Web.WebFile
            Get
                If _WebFile Is Nothing Then
                    _WebFile = New GartaNia.Fundamentals.Model.Providers.Database.Web.WebFile(Provider:=Me)
                End If
                Return _WebFile
            End Get
        End Property
#End Region
#Region "WebPartContentTemplate"
        Private _WebPartContentTemplate As GartaNia.Fundamentals.Model.Providers.Database.Web.WebPartContentTemplate
        Public Overrides ReadOnly Property WebPartContentTemplate As Providers.Web.WebPartContentTemplate
            Get
                If _WebPartContentTemplate Is Nothing Then
                    _WebPartContentTemplate = New GartaNia.Fundamentals.Model.Providers.Database.Web.WebPartContentTemplate(Provider:=Me)
                End If
                Return _WebPartContentTemplate
            End Get
        End Property
#End Region
#Region "WebPart"
        Private _WebPart As GartaNia.Fundamentals.Model.Providers.Database.Web.WebPart
        Public Overrides ReadOnly Property WebPart As Providers.Web.WebPart
            Get
                If _WebPart Is Nothing Then
                    _WebPart = New GartaNia.Fundamentals.Model.Providers.Database.Web.WebPart(Provider:=Me)
                End If
                Return _WebPart
            End Get
        End Property
#End Region
#Region "WebSiteZoneTemplate"
        Private _WebSiteZoneTemplate As GartaNia.Fundamentals.Model.Providers.Database.Web.WebSiteZoneTemplate
        Public Overrides ReadOnly Property WebSiteZoneTemplate As Providers.Web.WebSiteZoneTemplate
            Get
                If _WebSiteZoneTemplate Is Nothing Then
                    _WebSiteZoneTemplate = New GartaNia.Fundamentals.Model.Providers.Database.Web.WebSiteZoneTemplate(Provider:=Me)
                End If
                Return _WebSiteZoneTemplate
            End Get
        End Property
#End Region
#Region "WebComment"
        Private _WebComment As GartaNia.Fundamentals.Model.Providers.Database.Web.WebComment
        Public Overrides ReadOnly Property WebComment As Providers.Web.WebComment
            Get
                If _WebComment Is Nothing Then
                    _WebComment = New GartaNia.Fundamentals.Model.Providers.Database.Web.WebComment(Provider:=Me)
                End If
                Return _WebComment
            End Get
        End Property
#End Region
#Region "WebCommentAttachment"
        Private _WebCommentAttachment As GartaNia.Fundamentals.Model.Providers.Database.Web.WebCommentAttachment
        Public Overrides ReadOnly Property WebCommentAttachment As Providers.Web.WebCommentAttachment
            Get
                If _WebCommentAttachment Is Nothing Then
                    _WebCommentAttachment = New GartaNia.Fundamentals.Model.Providers.Database.Web.WebCommentAttachment(Provider:=Me)
                End If
                Return _WebCommentAttachment
            End Get
        End Property
#End Region
#Region "WebMenuDesign"
        Private _WebMenuDesign As GartaNia.Fundamentals.Model.Providers.Database.Web.WebMenuDesign
        Public Overrides ReadOnly Property WebMenuDesign As Providers.Web.WebMenuDesign
            Get
                If _WebMenuDesign Is Nothing Then
                    _WebMenuDesign = New GartaNia.Fundamentals.Model.Providers.Database.Web.WebMenuDesign(Provider:=Me)
                End If
                Return _WebMenuDesign
            End Get
        End Property
#End Region
#Region "WebLike"
        Private _WebLike As GartaNia.Fundamentals.Model.Providers.Database.Web.WebLike
        Public Overrides ReadOnly Property WebLike As Providers.Web.WebLike
            Get
                If _WebLike Is Nothing Then
                    _WebLike = New GartaNia.Fundamentals.Model.Providers.Database.Web.WebLike(Provider:=Me)
                End If
                Return _WebLike
            End Get
        End Property
#End Region
#Region "WebProjectSpaceTemplate"
        Private _WebProjectSpaceTemplate As GartaNia.Fundamentals.Model.Providers.Database.Web.WebProjectSpaceTemplate
        Public Overrides ReadOnly Property WebProjectSpaceTemplate As Providers.Web.WebProjectSpaceTemplate
            Get
                If _WebProjectSpaceTemplate Is Nothing Then
                    _WebProjectSpaceTemplate = New GartaNia.Fundamentals.Model.Providers.Database.Web.WebProjectSpaceTemplate(Provider:=Me)
                End If
                Return _WebProjectSpaceTemplate
            End Get
        End Property
#End Region
#Region "WebStyleSheet"
        Private _WebStyleSheet As GartaNia.Fundamentals.Model.Providers.Database.Web.WebStyleSheet
        Public Overrides ReadOnly Property WebStyleSheet As Providers.Web.WebStyleSheet
            Get
                If _WebStyleSheet Is Nothing Then
                    _WebStyleSheet = New GartaNia.Fundamentals.Model.Providers.Database.Web.WebStyleSheet(Provider:=Me)
                End If
                Return _WebStyleSheet
            End Get
        End Property
#End Region
#Region "WebStyleSheetItem"
        Private _WebStyleSheetItem As GartaNia.Fundamentals.Model.Providers.Database.Web.WebStyleSheetItem
        Public Overrides ReadOnly Property WebStyleSheetItem As Providers.Web.WebStyleSheetItem
            Get
                If _WebStyleSheetItem Is Nothing Then
                    _WebStyleSheetItem = New GartaNia.Fundamentals.Model.Providers.Database.Web.WebStyleSheetItem(Provider:=Me)
                End If
                Return _WebStyleSheetItem
            End Get
        End Property
#End Region
#Region "WebColorType"
        Private _WebColorType As GartaNia.Fundamentals.Model.Providers.Database.Web.WebColorType
        Public Overrides ReadOnly Property WebColorType As Providers.Web.WebColorType
            Get
                If _WebColorType Is Nothing Then
                    _WebColorType = New GartaNia.Fundamentals.Model.Providers.Database.Web.WebColorType(Provider:=Me)
                End If
                Return _WebColorType
            End Get
        End Property
#End Region
#Region "WebStyleSheetColor"
        Private _WebStyleSheetColor As GartaNia.Fundamentals.Model.Providers.Database.Web.WebStyleSheetColor
        Public Overrides ReadOnly Property WebStyleSheetColor As Providers.Web.WebStyleSheetColor
            Get
                If _WebStyleSheetColor Is Nothing Then
                    _WebStyleSheetColor = New GartaNia.Fundamentals.Model.Providers.Database.Web.WebStyleSheetColor(Provider:=Me)
                End If
                Return _WebStyleSheetColor
            End Get
        End Property
#End Region
#Region "WebLogin"
        Private _WebLogin As GartaNia.Fundamentals.Model.Providers.Database.Web.WebLogin
        Public Overrides ReadOnly Property WebLogin As Providers.Web.WebLogin
            Get
                If _WebLogin Is Nothing Then
                    _WebLogin = New GartaNia.Fundamentals.Model.Providers.Database.Web.WebLogin(Provider:=Me)
                End If
                Return _WebLogin
            End Get
        End Property
#End Region
#Region "WebPasswordReset"
        Private _WebPasswordReset As GartaNia.Fundamentals.Model.Providers.Database.Web.WebPasswordReset
        Public Overrides ReadOnly Property WebPasswordReset As Providers.Web.WebPasswordReset
            Get
                If _WebPasswordReset Is Nothing Then
                    _WebPasswordReset = New GartaNia.Fundamentals.Model.Providers.Database.Web.WebPasswordReset(Provider:=Me)
                End If
                Return _WebPasswordReset
            End Get
        End Property
#End Region

#Region "WebEditedDocument"
        Private _WebEditedDocument As GartaNia.Fundamentals.Model.Providers.Database.Web.WebEditedDocument
        Public Overrides ReadOnly Property WebEditedDocument As Providers.Web.WebEditedDocument
            Get
                If _WebEditedDocument Is Nothing Then
                    _WebEditedDocument = New GartaNia.Fundamentals.Model.Providers.Database.Web.WebEditedDocument(Provider:=Me)
                End If
                Return _WebEditedDocument
            End Get
        End Property
#End Region
#Region "WebProcess"
        Private _WebProcess As GartaNia.Fundamentals.Model.Providers.Database.Web.WebProcess
        Public Overrides ReadOnly Property WebProcess As Providers.Web.WebProcess
            Get
                If _WebProcess Is Nothing Then
                    _WebProcess = New GartaNia.Fundamentals.Model.Providers.Database.Web.WebProcess(Provider:=Me)
                End If
                Return _WebProcess
            End Get
        End Property
#End Region

#Region "WebTrustedSite"
        Private _WebTrustedSite As GartaNia.Fundamentals.Model.Providers.Database.Web.WebTrustedSite
        Public Overrides ReadOnly Property WebTrustedSite As Providers.Web.WebTrustedSite
            Get
                If _WebTrustedSite Is Nothing Then
                    _WebTrustedSite = New GartaNia.Fundamentals.Model.Providers.Database.Web.WebTrustedSite(Provider:=Me)
                End If
                Return _WebTrustedSite
            End Get
        End Property
#End Region
#Region "WebSiteSubscription"
        Private _WebSiteSubscription As GartaNia.Fundamentals.Model.Providers.Database.Web.WebSiteSubscription
        Public Overrides ReadOnly Property WebSiteSubscription As Providers.Web.WebSiteSubscription
            Get
                If _WebSiteSubscription Is Nothing Then
                    _WebSiteSubscription = New GartaNia.Fundamentals.Model.Providers.Database.Web.WebSiteSubscription(Provider:=Me)
                End If
                Return _WebSiteSubscription
            End Get
        End Property
#End Region

#Region "WebStream"
        Private _WebStream As GartaNia.Fundamentals.Model.Providers.Database.Web.WebStream
        Public Overrides ReadOnly Property WebStream As Providers.Web.WebStream
            Get
                If _WebStream Is Nothing Then
                    _WebStream = New GartaNia.Fundamentals.Model.Providers.Database.Web.WebStream(Provider:=Me)
                End If
                Return _WebStream
            End Get
        End Property
#End Region
#Region "WebSubscribedAction"
        Private _WebSubscribedAction As GartaNia.Fundamentals.Model.Providers.Database.Web.WebSubscribedAction
        Public Overrides ReadOnly Property WebSubscribedAction As Providers.Web.WebSubscribedAction
            Get
                If _WebSubscribedAction Is Nothing Then
                    _WebSubscribedAction = New GartaNia.Fundamentals.Model.Providers.Database.Web.WebSubscribedAction(provider:=Me)
                End If
                Return _WebSubscribedAction
            End Get
        End Property
#End Region

#Region "WebVisit"

#Region "WebVisit Provider"
        Private _WebVisit As Database.Web.WebVisit
        ''' <summary>
        ''' WebVisit sits in a region of its own inside the Web region; it is created lazily like
        ''' the other web handlers.
        ''' </summary>
        Public Overrides ReadOnly Property WebVisit() As Providers.Web.WebVisit
            Get
                If _WebVisit Is Nothing Then
                    _WebVisit = New Database.Web.WebVisit(Provider:=Me)
                End If
                Return _WebVisit
            End Get
        End Property
#End Region

#End Region


#Region "Web Site Confirmation"
        Private _SmsConfirmation As Database.Web.SmsConfirmation
        ''' <summary>
        ''' SmsConfirmation, IPAddress and AuthenticatorSession are built from Database.Web and
        ''' passed provider:=Me.
        ''' </summary>
        Public Overrides ReadOnly Property SmsConfirmation As Providers.Web.SmsConfirmation
            Get
                If _SmsConfirmation Is Nothing Then
                    _SmsConfirmation = New Database.Web.SmsConfirmation(provider:=Me)
                End If
                Return _SmsConfirmation
            End Get
        End Property
#End Region
#Region "Web IP Address"
        Private _IPAddress As Database.Web.IPAddress
        Public Overrides ReadOnly Property IPAddress As Providers.Web.IPAddress
            Get
                If _IPAddress Is Nothing Then
                    _IPAddress = New Database.Web.IPAddress(provider:=Me)
                End If
                Return _IPAddress
            End Get
        End Property
#End Region
#Region "Web Site Authenticator"
        Private _AuthenticatorSession As Database.Web.AuthenticatorSession
        Public Overrides ReadOnly Property AuthenticatorSession As Providers.Web.AuthenticatorSession
            Get
                If _AuthenticatorSession Is Nothing Then
                    _AuthenticatorSession = New Database.Web.AuthenticatorSession(provider:=Me)
                End If
                Return _AuthenticatorSession
            End Get
        End Property
#End Region
#End Region
#Region "Explorers"

#Region "ExplorerSorting"
        Private _ExplorerSorting As Database.Explorers.ExplorerSorting
        Public Overrides ReadOnly Property ExplorerSorting As Providers.Explorers.ExplorerSorting
            Get
                If _ExplorerSorting Is Nothing Then
                    _ExplorerSorting = New Database.Explorers.ExplorerSorting(Provider:=Me)
                End If
                Return _ExplorerSorting
            End Get
        End Property
#End Region
#Region "ExplorerItems"
        Private _ExplorerItems As Database.Explorers.ExplorerItems
        Public Overrides ReadOnly Property ExplorerItems As Providers.Explorers.ExplorerItems
            Get
                If _ExplorerItems Is Nothing Then
                    _ExplorerItems = New Database.Explorers.ExplorerItems(Provider:=Me)
                End If
                Return _ExplorerItems
            End Get
        End Property
#End Region

#End Region
#Region "LinkedPicture"
        Private _LinkedPicture As LinkedPicture
        Public Overrides ReadOnly Property LinkedPicture() As Providers.LinkedPicture
            Get
                If _LinkedPicture Is Nothing Then
                    _LinkedPicture = New LinkedPicture(Me)
                End If
                Return _LinkedPicture
            End Get
        End Property
#End Region
#Region "Synonym"
        Private _Synonym As Synonym
        Public Overrides ReadOnly Property Synonym() As Providers.Search.Synonym
            Get
                If _Synonym Is Nothing Then
                    _Synonym = New Synonym(Me)
                End If
                Return _Synonym
            End Get
        End Property
#End Region
#Region "LetterMailing"

#Region "LetterMailingList"
        Private _LetterMailingList As GartaNia.Fundamentals.Model.Providers.Database.LetterMailing.LetterMailingList
        Public Overrides ReadOnly Property LetterMailingList As Providers.LetterMailing.LetterMailingList
            Get
                If _LetterMailingList Is Nothing Then
                    _LetterMailingList = New GartaNia.Fundamentals.Model.Providers.Database.LetterMailing.LetterMailingList(Provider:=Me)
                End If
                Return _LetterMailingList
            End Get
        End Property
#End Region
#Region "LetterMailingListEntry"
        Private _LetterMailingListEntry As GartaNia.Fundamentals.Model.Providers.Database.LetterMailing.LetterMailingListEntry
        Public Overrides ReadOnly Property LetterMailingListEntry As Providers.LetterMailing.LetterMailingListEntry
            Get
                If _LetterMailingListEntry Is Nothing Then
                    _LetterMailingListEntry = New GartaNia.Fundamentals.Model.Providers.Database.LetterMailing.LetterMailingListEntry(Provider:=Me)
                End If
                Return _LetterMailingListEntry
            End Get
        End Property
#End Region


#End Region
#Region "NoteProfile"
        Private _NoteProfile As NoteProfile
        Public Overrides ReadOnly Property NoteProfile() As Providers.NoteProfile
            Get
                If _NoteProfile Is Nothing Then
                    _NoteProfile = New NoteProfile(Me)
                End If
                Return _NoteProfile
            End Get
        End Property
#End Region
#Region "WorkflowActivityLogEntry"
        Private _WorkflowActivityLogEntry As WorkflowActivityLogEntry
        Public Overrides ReadOnly Property WorkflowActivityLogEntry() As Providers.WorkflowActivityLogEntry
            Get
                If _WorkflowActivityLogEntry Is Nothing Then
                    _WorkflowActivityLogEntry = New WorkflowActivityLogEntry(Me)
                End If
                Return _WorkflowActivityLogEntry
            End Get
        End Property
#End Region
#Region "Subscription"
        Private _Subscription As Subscription
        Public Overrides ReadOnly Property Subscription As Providers.Subscription
            Get
                If _Subscription Is Nothing Then
                    _Subscription = New Subscription(provider:=Me)
                End If
                Return _Subscription
            End Get
        End Property
        Private _SubscriptionInfo As SubscriptionInfo
        ''' <summary>
        ''' Unlike its neighbours, this getter creates no handler. It returns the field as it
        ''' stands, which is Nothing until the field is assigned.
        ''' </summary>
        Public Overrides ReadOnly Property SubscriptionInfo As Providers.SubscriptionInfo
            Get
                Return _SubscriptionInfo
            End Get
        End Property
#End Region
#Region "SubscriptionUser"
        Private _SubscriptionUser As SubscriptionUser
        Public Overrides ReadOnly Property SubscriptionUser As Providers.SubscriptionUser
            Get
                If _SubscriptionUser Is Nothing Then
                    _SubscriptionUser = New SubscriptionUser(Me)
                End If
                Return _SubscriptionUser
            End Get
        End Property
#End Region
#Region "CheckInParameters"
        Private _CheckInParameters As CheckInParameters
        Public Overrides ReadOnly Property CheckInParameters As Providers.CheckInParameters
            Get
                If _CheckInParameters Is Nothing Then
                    _CheckInParameters = New CheckInParameters(Me)
                End If
                Return _CheckInParameters
            End Get
        End Property
#End Region
#Region "WorkflowSendEvent"
        Private _WorkflowSendEvent As WorkflowSendEvent
        Public Overrides ReadOnly Property WorkflowSendEvent As Providers.WorkflowSendEvent
            Get
                If _WorkflowSendEvent Is Nothing Then
                    _WorkflowSendEvent = New WorkflowSendEvent(Me)
                End If
                Return _WorkflowSendEvent
            End Get
        End Property
#End Region
#Region "Configuration"
        Private _Configuration As Configuration
        Public Overrides ReadOnly Property Configuration As Providers.Configuration.Configuration
            Get
                If _Configuration Is Nothing Then
                    _Configuration = New Configuration(Me)
                End If
                Return _Configuration
            End Get
        End Property
#End Region
#Region "Mobile"
        Private _UserMobile As Database.Users.UserMobile
        Public Overrides ReadOnly Property UserMobile As Providers.Users.UserMobile
            Get
                If _UserMobile Is Nothing Then
                    _UserMobile = New Database.Users.UserMobile(Me)
                End If

                ' The blank line before Return changes nothing; this is the same create-once
                ' pattern.
                Return _UserMobile
            End Get
        End Property
#End Region
#Region "Archiving"

#Region "StateArchiveDocument"
        Private _StateArchiveDocumentProperty As Database.Archiving.StateArchiveDocument
        ''' <summary>
        ''' The property StateArchiveDocument is backed by a field named
        ''' _StateArchiveDocumentProperty.
        ''' </summary>
        Public Overrides ReadOnly Property StateArchiveDocument() As Providers.Archiving.StateArchiveDocument
            Get
                If _StateArchiveDocumentProperty Is Nothing Then
                    _StateArchiveDocumentProperty = New Database.Archiving.StateArchiveDocument(Me)
                End If
                Return _StateArchiveDocumentProperty
            End Get
        End Property
#End Region
#Region "StateArchiveCompany"
        Private _StateArchiveCompanyProperty As Database.Archiving.Company
        ''' <summary>
        ''' StateArchiveCompany returns Providers.Archiving.Company, a different type from the
        ''' CompanyPart handler behind the Company property.
        ''' </summary>
        Public Overrides ReadOnly Property StateArchiveCompany() As Providers.Archiving.Company
            Get
                If _StateArchiveCompanyProperty Is Nothing Then
                    _StateArchiveCompanyProperty = New Database.Archiving.Company(Me)
                End If
                Return _StateArchiveCompanyProperty
            End Get
        End Property
#End Region
#Region "StateArchivePerson"
        Private _StateArchivePersonProperty As Database.Archiving.Person
        ''' <summary>
        ''' StateArchivePerson likewise returns Providers.Archiving.Person, not the PersonPart
        ''' handler behind Person.
        ''' </summary>
        Public Overrides ReadOnly Property StateArchivePerson() As Providers.Archiving.Person
            Get
                If _StateArchivePersonProperty Is Nothing Then
                    _StateArchivePersonProperty = New Database.Archiving.Person(Me)
                End If
                Return _StateArchivePersonProperty
            End Get
        End Property
#End Region
#Region "Archiving Period"
        Private _Period As Database.Archiving.Period
        Public Overrides ReadOnly Property Period As Providers.Archiving.Period
            Get
                If _Period Is Nothing Then
                    _Period = New Database.Archiving.Period(provider:=Me)
                End If
                Return _Period
            End Get
        End Property
#End Region
#Region "ArchivingPeriodDocument"
        Private _PeriodDocument As Database.Archiving.PeriodDocument
        Public Overrides ReadOnly Property PeriodDocument As Providers.Archiving.PeriodDocument
            Get
                If _PeriodDocument Is Nothing Then
                    _PeriodDocument = New Database.Archiving.PeriodDocument(provider:=Me)
                End If
                Return _PeriodDocument
            End Get
        End Property

        ''' <summary>
        ''' The field uses the Providers.Archiving base type, while the constructor builds
        ''' Database.Archiving.ArchiveDocument.
        ''' </summary>
        Private _ArchiveDocument As Providers.Archiving.ArchiveDocument
        Public Overrides ReadOnly Property ArchiveDocument As Providers.Archiving.ArchiveDocument
            Get

                If _ArchiveDocument Is Nothing Then
                    _ArchiveDocument = New Database.Archiving.ArchiveDocument(provider:=Me)
                End If

                Return _ArchiveDocument
            End Get
        End Property


#End Region
#End Region
#Region "Explorers"

#Region "Explorer View"
        ''' <summary>
        ''' A second region called Explorers starts here. Regions only fold text in the editor, so
        ''' these handlers behave exactly like the ExplorerSorting and ExplorerItems handlers above.
        ''' </summary>
        Private _ExplorerView As Database.Explorers.ExplorerView
        Public Overrides ReadOnly Property ExplorerView As Providers.Explorers.ExplorerView
            Get
                If _ExplorerView Is Nothing Then
                    _ExplorerView = New Database.Explorers.ExplorerView(Provider:=Me)
                End If
                Return _ExplorerView
            End Get
        End Property
#End Region
#Region "ObjectCustomFieldValue"
        Private _ObjectCustomFieldValue As Database.Explorers.ObjectCustomFieldValue
        Public Overrides ReadOnly Property ObjectCustomFieldValue As Providers.Explorers.ObjectCustomFieldValue
            Get
                If _ObjectCustomFieldValue Is Nothing Then
                    _ObjectCustomFieldValue = New Database.Explorers.ObjectCustomFieldValue(Provider:=Me)
                End If
                Return _ObjectCustomFieldValue
            End Get
        End Property
#End Region
#Region "Explorer View Column Descriptor"
        Private _ExplorerColumnDescriptor As Database.Explorers.ExplorerColumnDescriptor
        Public Overrides ReadOnly Property ExplorerColumnDescriptor As Providers.Explorers.ExplorerColumnDescriptor
            Get
                If _ExplorerColumnDescriptor Is Nothing Then
                    _ExplorerColumnDescriptor = New Database.Explorers.ExplorerColumnDescriptor(Provider:=Me)
                End If
                Return _ExplorerColumnDescriptor
            End Get
        End Property
#End Region
#Region "Explorer View Cell Formatting Rule"
        Private _ExplorerCellFormattingRule As Database.Explorers.ExplorerCellFormattingRule
        Public Overrides ReadOnly Property ExplorerCellFormattingRule As Providers.Explorers.ExplorerCellFormattingRule
            Get
                If _ExplorerCellFormattingRule Is Nothing Then
                    _ExplorerCellFormattingRule = New Database.Explorers.ExplorerCellFormattingRule(Provider:=Me)
                End If
                Return _ExplorerCellFormattingRule
            End Get
        End Property
#End Region
#Region "Explorer View User Relation"
        Private _ExplorerViewUserRelation As Database.Explorers.ExplorerViewUserRelation
        Public Overrides ReadOnly Property ExplorerViewUserRelation As Providers.Explorers.ExplorerViewUserRelation
            Get
                If _ExplorerViewUserRelation Is Nothing Then
                    _ExplorerViewUserRelation = New Database.Explorers.ExplorerViewUserRelation(Provider:=Me)
                End If
                Return _ExplorerViewUserRelation
            End Get
        End Property
#End Region

#End Region
#Region "DebuggInfo"
        Private _DebugInfo As DebugInfo
        Public Overrides ReadOnly Property DebugInfo As Providers.DebugInfo
            Get
                If _DebugInfo Is Nothing Then
                    _DebugInfo = New DebugInfo(Me)
                End If
                Return _DebugInfo
            End Get
        End Property
#End Region
#Region "AD"

#Region "ADOU"
        Private _ADOU As ADOU
        ''' <summary>
        ''' ADOU returns Providers.AD.ADOU; AdMappingItem further down uses the same Providers.AD
        ''' namespace.
        ''' </summary>
        Public Overrides ReadOnly Property ADOU As Providers.AD.ADOU
            Get
                If _ADOU Is Nothing Then
                    _ADOU = New ADOU(Me)
                End If
                Return _ADOU
            End Get
        End Property
#End Region

#End Region
#Region "PropertyChangeRule"
        Private _PropertyChangeRule As PropertyChangeRule
        Public Overrides ReadOnly Property PropertyChangeRule As Providers.PropertyChangeRule.PropertyChangeRule
            Get
                If _PropertyChangeRule Is Nothing Then
                    _PropertyChangeRule = New PropertyChangeRule(Me)
                End If
                Return _PropertyChangeRule
            End Get
        End Property
#End Region
#Region "RuntimeMFRule"
        Private _RuntimeMFRule As RuntimeMFRule
        Public Overrides ReadOnly Property RuntimeMFRule As Providers.RuntimeMFRule.RuntimeMFRule
            Get
                If _RuntimeMFRule Is Nothing Then
                    _RuntimeMFRule = New RuntimeMFRule(Me)
                End If
                Return _RuntimeMFRule
            End Get
        End Property
#End Region
#Region "PerfomanceTestResult"
        Private _PerfomanceTestResult As PerfomanceTestResult
        Public Overrides ReadOnly Property PerfomanceTestResult As Providers.PerfomanceTest.PerfomanceTestResult
            Get
                If _PerfomanceTestResult Is Nothing Then
                    _PerfomanceTestResult = New PerfomanceTestResult(Me)
                End If
                Return _PerfomanceTestResult
            End Get
        End Property
#End Region
#Region "EnvironmentStatistics"
        Private _EnvironmentStatistics As EnvironmentStatistics
        Public Overrides ReadOnly Property EnvironmentStatistics As Providers.PerfomanceTest.EnvironmentStatistics
            Get
                If _EnvironmentStatistics Is Nothing Then
                    _EnvironmentStatistics = New EnvironmentStatistics(Me)
                End If
                Return _EnvironmentStatistics
            End Get
        End Property
#End Region
#Region "SQLServerSystemInfo"
        Private _SQLServerSystemInfo As SQLServerSystemInfo
        Public Overrides ReadOnly Property SQLServerSystemInfo As Providers.PerfomanceTest.SQLServerSystemInfo
            Get
                If _SQLServerSystemInfo Is Nothing Then
                    _SQLServerSystemInfo = New SQLServerSystemInfo(Me)
                End If
                Return _SQLServerSystemInfo
            End Get
        End Property
#End Region
#Region "ImageRule"
        Private _ImageRule As ImageRule
        Public Overrides ReadOnly Property ImageRule As Providers.ImageMetadata.ImageRule
            Get
                If _ImageRule Is Nothing Then
                    _ImageRule = New ImageRule(Me)
                End If
                Return _ImageRule
            End Get
        End Property
#End Region
#Region "AdMappingItem"
        Private _AdMappingItem As AdMappingItem
        Public Overrides ReadOnly Property AdMappingItem As Providers.AD.AdMappingItem
            Get
                If _AdMappingItem Is Nothing Then
                    _AdMappingItem = New AdMappingItem(Me)
                End If
                Return _AdMappingItem
            End Get
        End Property
#End Region
#Region "Feature"
        Private _Feature As Feature
        Public Overrides ReadOnly Property Feature As Providers.Feature
            Get
                If _Feature Is Nothing Then
                    _Feature = New Feature(Me)
                End If
                Return _Feature
            End Get
        End Property
#End Region
#Region "OutlookAppointment"
        Private _OutlookAppointment As OutlookAppointment
        Public Overrides ReadOnly Property OutlookAppointment As Providers.OutlookAppointment
            Get
                If _OutlookAppointment Is Nothing Then
                    _OutlookAppointment = New OutlookAppointment(Me)
                End If
                Return _OutlookAppointment
            End Get
        End Property
#End Region
#Region "SearchLogItem"
        Private _SearchLogItem As SearchLogItem
        Public Overrides ReadOnly Property SearchLogItem As Providers.SearchLogItem
            Get
                If _SearchLogItem Is Nothing Then
                    _SearchLogItem = New SearchLogItem(Me)
                End If
                Return _SearchLogItem
            End Get
        End Property
#End Region
#Region "CustomImage"
        Private _CustomImage As CustomImage
        Public Overrides ReadOnly Property CustomImage As Providers.CustomImage
            Get
                If _CustomImage Is Nothing Then
                    _CustomImage = New CustomImage(Me)
                End If
                Return _CustomImage
            End Get
        End Property
#End Region
#Region "FileStatusTracking"
        Private _FileStatusTracking As FileStatusTracking
        Public Overrides ReadOnly Property FileStatusTracking As Providers.FileStatusTracking
            Get
                If _FileStatusTracking Is Nothing Then
                    _FileStatusTracking = New FileStatusTracking(Me)
                End If
                Return _FileStatusTracking
            End Get
        End Property
#End Region
#Region "DocumentStatusTracking"
        Private _DocumentStatusTracking As DocumentStatusTracking
        Public Overrides ReadOnly Property DocumentStatusTracking As Providers.DocumentStatusTracking
            Get
                If _DocumentStatusTracking Is Nothing Then
                    _DocumentStatusTracking = New DocumentStatusTracking(Me)
                End If
                Return _DocumentStatusTracking
            End Get
        End Property
#End Region
#Region "Subject"
        Private _Subject As Subject
        Public Overrides ReadOnly Property Subject As Providers.Subject
            Get
                If _Subject Is Nothing Then
                    _Subject = New Subject(Me)
                End If
                Return _Subject
            End Get
        End Property
#End Region
#Region "CaseArchiveMapping"
        Private _CaseArchiveMapping As CaseArchiveMapping
        Public Overrides ReadOnly Property CaseArchiveMapping As Providers.CaseArchiveMapping
            Get
                If _CaseArchiveMapping Is Nothing Then
                    _CaseArchiveMapping = New CaseArchiveMapping(Me)
                End If
                Return _CaseArchiveMapping
            End Get
        End Property
#End Region
#Region "DigitalKommunikation"

#Region "DigitalPostShipment"
        Private _DigitalPostShipment As DigitalPostShipment
        Public Overrides ReadOnly Property DigitalPostShipment As Providers.DigitalPostShipment
            Get
                If _DigitalPostShipment Is Nothing Then
                    _DigitalPostShipment = New DigitalPostShipment(Me)
                End If
                Return _DigitalPostShipment
            End Get
        End Property
#End Region
#Region "DigitalPostMessage"
        Private _DigitalPostMessage As DigitalPostMessage
        Public Overrides ReadOnly Property DigitalPostMessage As Providers.DigitalPostMessage
            Get
                If _DigitalPostMessage Is Nothing Then
                    _DigitalPostMessage = New DigitalPostMessage(Me)
                End If
                Return _DigitalPostMessage
            End Get
        End Property
#End Region
#Region "DigitalPostReceivedMessage"

        Private _DigitalPostReceivedMessage As DigitalPostReceivedMessage
        Public Overrides ReadOnly Property DigitalPostReceivedMessage As Providers.DigitalPostReceivedMessage
            Get
                If _DigitalPostReceivedMessage Is Nothing Then
                    _DigitalPostReceivedMessage = New DigitalPostReceivedMessage(Me)
                End If
                Return _DigitalPostReceivedMessage
            End Get
        End Property
#End Region
#Region "DigitalPostAttachment"
        Private _DigitalPostAttachment As DigitalPostAttachment
        Public Overrides ReadOnly Property DigitalPostAttachment As Providers.DigitalPostAttachment
            Get
                If _DigitalPostAttachment Is Nothing Then
                    _DigitalPostAttachment = New DigitalPostAttachment(Me)
                End If
                Return _DigitalPostAttachment
            End Get
        End Property
#End Region
#Region "DigitalPostLog"
        Private _DigitalPostLog As DigitalPostLog
        Public Overrides ReadOnly Property DigitalPostLog As Providers.DigitalPostLog
            Get
                If _DigitalPostLog Is Nothing Then
                    _DigitalPostLog = New DigitalPostLog(Me)
                End If
                Return _DigitalPostLog
            End Get
        End Property
#End Region
#Region "DigitalPostSenderSystem"
        Private _DigitalPostSenderSystem As DigitalPostSenderSystem
        Public Overrides ReadOnly Property DigitalPostSenderSystem As Providers.DigitalPostSenderSystem
            Get
                If _DigitalPostSenderSystem Is Nothing Then
                    _DigitalPostSenderSystem = New DigitalPostSenderSystem(Me)
                End If
                Return _DigitalPostSenderSystem
            End Get
        End Property
#End Region
#Region "DigitalPostReceiverSystem"
        Private _DigitalPostReceiverSystem As DigitalPostReceiverSystem
        Public Overrides ReadOnly Property DigitalPostReceiverSystem As Providers.DigitalPostReceiverSystem
            Get
                If _DigitalPostReceiverSystem Is Nothing Then
                    _DigitalPostReceiverSystem = New DigitalPostReceiverSystem(Me)
                End If
                Return _DigitalPostReceiverSystem
            End Get
        End Property
#End Region
#Region "MailRoomBatchDocument"
        Private _MailRoomBatchDocument As MailRoomBatchDocument
        Public Overrides ReadOnly Property MailRoomBatchDocument As Providers.MailRoomBatchDocument
            Get
                If _MailRoomBatchDocument Is Nothing Then
                    _MailRoomBatchDocument = New MailRoomBatchDocument(Me)
                End If
                Return _MailRoomBatchDocument
            End Get
        End Property
#End Region

#End Region
#Region "DatabaseConnection"
        Private _DatabaseConnection As Database.DatabaseConnection.DatabaseConnection
        Public Overrides ReadOnly Property DatabaseConnection As Providers.DatabaseConnection.DatabaseConnection
            Get
                If _DatabaseConnection Is Nothing Then
                    _DatabaseConnection = New Database.DatabaseConnection.DatabaseConnection(Me)
                End If
                Return _DatabaseConnection
            End Get
        End Property
#End Region
#Region "Alert"
        Private _Alert As Database.Alert.Alert
        Public Overrides ReadOnly Property Alert As Providers.Alert.Alert
            Get
                If _Alert Is Nothing Then
                    _Alert = New Database.Alert.Alert(Me)
                End If
                Return _Alert
            End Get
        End Property
#End Region
#Region "Activity"
        Private _Activity As Database.Activity.Activity
        Public Overrides ReadOnly Property Activity As Providers.Activity.Activity
            Get
                If _Activity Is Nothing Then
                    _Activity = New Database.Activity.Activity(Me)
                End If
                Return _Activity
            End Get
        End Property
#End Region
#Region "agenda"

#Region "Folder"
        Private _AgendaFolder As Folder
        ''' <summary>
        ''' The property is AgendaFolder, but the field type and the constructor use the short name
        ''' Folder.
        ''' </summary>
        Public Overrides ReadOnly Property AgendaFolder As Providers.Agenda.Folder
            Get
                If _AgendaFolder Is Nothing Then
                    _AgendaFolder = New Folder(Me)
                End If
                Return _AgendaFolder
            End Get
        End Property
#End Region
#Region "Committee"
        Private _AgendaCommittee As Committee
        Public Overrides ReadOnly Property AgendaCommittee As Providers.Agenda.Committee
            Get
                If _AgendaCommittee Is Nothing Then
                    _AgendaCommittee = New Committee(Me)
                End If
                Return _AgendaCommittee
            End Get
        End Property
#End Region
#Region "CommitteeMember"
        Private _AgendaCommitteeMember As CommitteeMember
        Public Overrides ReadOnly Property AgendaCommitteeMember As Providers.Agenda.CommitteeMember
            Get
                If _AgendaCommitteeMember Is Nothing Then
                    _AgendaCommitteeMember = New CommitteeMember(Me)
                End If
                Return _AgendaCommitteeMember
            End Get
        End Property
#End Region
#Region "AgendaFunction"
        Private _AgendaFunction As AgendaFunction
        Public Overrides ReadOnly Property AgendaFunction As Providers.Agenda.AgendaFunction
            Get
                If _AgendaFunction Is Nothing Then
                    _AgendaFunction = New AgendaFunction(Me)
                End If
                Return _AgendaFunction
            End Get
        End Property
#End Region
#Region "UpdateInfo"
        Private _UpdateInfo As UpdateInfo
        Public Overrides ReadOnly Property UpdateInfo As Providers.UpdateInfo
            Get
                If _UpdateInfo Is Nothing Then
                    _UpdateInfo = New UpdateInfo(Me)
                End If
                Return _UpdateInfo
            End Get
        End Property
#End Region
#Region "AgendaMeeting"
        Private _AgendaMeeting As AgendaMeeting
        Public Overrides ReadOnly Property AgendaMeeting As Providers.Agenda.AgendaMeeting
            Get
                If _AgendaMeeting Is Nothing Then
                    _AgendaMeeting = New AgendaMeeting(Me)
                End If
                Return _AgendaMeeting
            End Get
        End Property
#End Region
#Region "ReportTypeRelation"
        ''' <summary>
        ''' The field is declared with the Providers base type, not the type that the constructor
        ''' below builds.
        ''' </summary>
        Private _ReportTypeRelation As Providers.ReportTypeRelation
        Public Overrides ReadOnly Property ReportTypeRelation As Providers.ReportTypeRelation
            Get
                If _ReportTypeRelation Is Nothing Then
                    _ReportTypeRelation = New ReportTypeRelation(Me)
                End If
                Return _ReportTypeRelation
            End Get
        End Property
#End Region

#Region "AgendaMeetingMember"
        Private _AgendaMeetingMember As AgendaMeetingMember
        Public Overrides ReadOnly Property AgendaMeetingMember As Providers.Agenda.AgendaMeetingMember
            Get
                If _AgendaMeetingMember Is Nothing Then
                    _AgendaMeetingMember = New AgendaMeetingMember(Me)
                End If
                Return _AgendaMeetingMember
            End Get
        End Property
#End Region
#Region "AgendaItem"
        Private _AgendaItem As AgendaItem
        Public Overrides ReadOnly Property AgendaItem As Providers.Agenda.AgendaItem
            Get
                If _AgendaItem Is Nothing Then
                    _AgendaItem = New AgendaItem(Me)
                End If
                Return _AgendaItem
            End Get
        End Property
#End Region
#Region "AgendaItemForMerge"
        Private _AgendaItemForMerge As AgendaItemForMerge
        Public Overrides ReadOnly Property AgendaItemForMerge As Providers.Agenda.AgendaItemForMerge
            Get
                If _AgendaItemForMerge Is Nothing Then
                    _AgendaItemForMerge = New AgendaItemForMerge(Me)
                End If
                Return _AgendaItemForMerge
            End Get
        End Property
#End Region
#Region "AgendaItemHistory"
        Private _AgendaItemHistory As AgendaItemHistory
        Public Overrides ReadOnly Property AgendaItemHistory As Providers.Agenda.AgendaItemHistory
            Get
                If _AgendaItemHistory Is Nothing Then
                    _AgendaItemHistory = New AgendaItemHistory(Me)
                End If
                Return _AgendaItemHistory
            End Get
        End Property
#End Region
#Region "AgendaAttachment"
        Private _AgendaAttachment As AgendaAttachment
        Public Overrides ReadOnly Property AgendaAttachment As Providers.Agenda.AgendaAttachment
            Get
                If _AgendaAttachment Is Nothing Then
                    _AgendaAttachment = New AgendaAttachment(Me)
                End If
                Return _AgendaAttachment
            End Get
        End Property
#End Region
#End Region
#Region "OutlookExclusion"
        Private _OutlookExclusion As OutlookExclusion
        Public Overrides ReadOnly Property OutlookExclusion As Providers.OutlookExclusion
            Get
                If _OutlookExclusion Is Nothing Then
                    _OutlookExclusion = New OutlookExclusion(Me)
                End If
                Return _OutlookExclusion
            End Get
        End Property
#End Region
#Region "Installation History"
        Private _InstallationHistory As InstallationHistory
        Public Overrides ReadOnly Property InstallationHistory As Providers.InstallationHistory
            Get
                If _InstallationHistory Is Nothing Then
                    _InstallationHistory = New InstallationHistory(Me)
                End If
                Return _InstallationHistory
            End Get
        End Property
#End Region
#Region "DtSearchQueryValidationRule"
        Private _DtSearchQueryValidationRule As DtSearchQueryValidationRule
        Public Overrides ReadOnly Property DtSearchQueryValidationRule As Providers.DtSearchQueryValidationRule
            Get
                If _DtSearchQueryValidationRule Is Nothing Then
                    _DtSearchQueryValidationRule = New DtSearchQueryValidationRule(Me)
                End If
                Return _DtSearchQueryValidationRule
            End Get
        End Property
#End Region
#Region "ReplacementRule"
        Private _ReplacementRule As ReplacementRule
        Public Overrides ReadOnly Property ReplacementRule As Providers.ReplacementRule
            Get
                If _ReplacementRule Is Nothing Then
                    _ReplacementRule = New ReplacementRule(Me)
                End If
                Return _ReplacementRule
            End Get
        End Property
#End Region
#Region "Agenda Generated Document"
        Private _AgendaGeneratedDocument As Database.Agenda.AgendaGeneratedDocument
        Public Overrides ReadOnly Property AgendaGeneratedDocument As Providers.Agenda.AgendaGeneratedDocument
            Get
                If _AgendaGeneratedDocument Is Nothing Then
                    _AgendaGeneratedDocument = New Database.Agenda.AgendaGeneratedDocument(Provider:=Me)
                End If
                Return _AgendaGeneratedDocument
            End Get
        End Property
#End Region
#Region "BI General"
        Public Overrides ReadOnly Property General As Providers.General
            Get
                ' Every read throws NotImplementedException, and no field exists to cache
                ' anything.
                Throw New NotImplementedException
            End Get
        End Property
#End Region

#Region "Currency"
        Private _Currency As Currency
        Public Overrides ReadOnly Property Currency As Providers.Currency
            Get
                If _Currency Is Nothing Then
                    _Currency = New Currency(Me)
                End If
                Return _Currency
            End Get
        End Property
#End Region
#Region "CurrencyRate"
        Private _CurrencyRate As CurrencyRate
        Public Overrides ReadOnly Property CurrencyRate As Providers.CurrencyRate
            Get
                If _CurrencyRate Is Nothing Then
                    _CurrencyRate = New CurrencyRate(Me)
                End If
                Return _CurrencyRate
            End Get
        End Property
#End Region

#Region "Agenda Annotated Document"
        Private _AgendaAnnotatedDocument As Database.Agenda.AgendaAnnotatedDocument
        Public Overrides ReadOnly Property AgendaAnnotatedDocument As Providers.Agenda.AgendaAnnotatedDocument
            Get
                If _AgendaAnnotatedDocument Is Nothing Then
                    _AgendaAnnotatedDocument = New Database.Agenda.AgendaAnnotatedDocument(Provider:=Me)
                End If
                Return _AgendaAnnotatedDocument
            End Get
        End Property
#End Region
#Region "Agenda Note"
        Private _AgendaNote As Database.Agenda.AgendaNote
        Public Overrides ReadOnly Property AgendaNote As Providers.Agenda.AgendaNote
            Get
                If _AgendaNote Is Nothing Then
                    _AgendaNote = New Database.Agenda.AgendaNote(Provider:=Me)
                End If
                Return _AgendaNote
            End Get
        End Property
#End Region
#Region "FeatureTrack"
        Private _FeatureTrack As FeatureTrack
        Public Overrides ReadOnly Property FeatureTrack As Providers.FeatureTrack
            Get
                If _FeatureTrack Is Nothing Then
                    _FeatureTrack = New FeatureTrack(provider:=Me)
                End If
                Return _FeatureTrack
            End Get
        End Property
#End Region
#Region "ComposePdfOutputTab"
        Private _ComposePdfOutputTab As ComposePdfOutputTab
        Public Overrides ReadOnly Property ComposePdfOutputTab As Providers.ComposePdfOutputTab
            Get
                If _ComposePdfOutputTab Is Nothing Then
                    _ComposePdfOutputTab = New ComposePdfOutputTab(provider:=Me)
                End If
                Return _ComposePdfOutputTab
            End Get
        End Property
#End Region


#Region "RecycleBin"

#Region "QueueEntry"
        ''' <summary>
        ''' The field uses the Providers.RecycleBin base type, while the constructor names the
        ''' Database.RecycleBin implementation in full.
        ''' </summary>
        Private _RecycleBinQueueEntry As Providers.RecycleBin.QueueEntry
        Public Overrides ReadOnly Property RecycleBinQueueEntry As Providers.RecycleBin.QueueEntry
            Get
                If _RecycleBinQueueEntry Is Nothing Then
                    _RecycleBinQueueEntry = New GartaNia.Fundamentals.Model.Providers.Database.RecycleBin.QueueEntry(Provider:=Me)
                End If
                Return _RecycleBinQueueEntry
            End Get
        End Property
#End Region
#End Region

#Region "ZipNode"
        Public Overrides ReadOnly Property ZipNode As Providers.GeneralZIP.ZipNode
            Get
                ' Every read throws NotImplementedException; nothing is created.
                Throw New NotImplementedException
            End Get
        End Property
#End Region

#Region "Conversation"
        ''' <summary>
        ''' This first Conversation handler stores its object in a base-typed field and is
        ''' independent of ConversationV2 near the end.
        ''' </summary>
        Private _Conversation As Providers.Conversation
        Public Overrides ReadOnly Property Conversation As Providers.Conversation
            Get
                If _Conversation Is Nothing Then
                    _Conversation = New Conversation(provider:=Me)
                End If
                Return _Conversation
            End Get
        End Property
#End Region
#Region "Signing"

#Region "Envelope"
        Private _Envelope As GartaNia.Fundamentals.Model.Providers.Database.Signing.Envelope
        Public Overrides ReadOnly Property Envelope As Providers.Signing.Envelope
            Get
                If _Envelope Is Nothing Then
                    _Envelope = New GartaNia.Fundamentals.Model.Providers.Database.Signing.Envelope(Provider:=Me)
                End If
                Return _Envelope
            End Get
        End Property
#End Region
#Region "EnvelopeDocument"
        Private _EnvelopeDocument As GartaNia.Fundamentals.Model.Providers.Database.Signing.EnvelopeDocument
        Public Overrides ReadOnly Property EnvelopeDocument As Providers.Signing.EnvelopeDocument
            Get
                If _EnvelopeDocument Is Nothing Then
                    _EnvelopeDocument = New GartaNia.Fundamentals.Model.Providers.Database.Signing.EnvelopeDocument(Provider:=Me)
                End If
                Return _EnvelopeDocument
            End Get
        End Property
#End Region
#Region "Signer"
        Private _Signer As GartaNia.Fundamentals.Model.Providers.Database.Signing.Signer
        Public Overrides ReadOnly Property Signer As Providers.Signing.Signer
            Get
                If _Signer Is Nothing Then
                    _Signer = New GartaNia.Fundamentals.Model.Providers.Database.Signing.Signer(Provider:=Me)
                End If
                Return _Signer
            End Get
        End Property
#End Region
#Region "SignerRoleType"
        Private _SignerRoleType As GartaNia.Fundamentals.Model.Providers.Database.Signing.SignerRoleType
        Public Overrides ReadOnly Property SignerRoleType As Providers.Signing.SignerRoleType
            Get
                If _SignerRoleType Is Nothing Then
                    _SignerRoleType = New GartaNia.Fundamentals.Model.Providers.Database.Signing.SignerRoleType(Provider:=Me)
                End If
                Return _SignerRoleType
            End Get
        End Property
#End Region
#Region "SignerRole"
        Private _SignerRole As GartaNia.Fundamentals.Model.Providers.Database.Signing.SignerRole
        Public Overrides ReadOnly Property SignerRole As Providers.Signing.SignerRole
            Get
                If _SignerRole Is Nothing Then
                    _SignerRole = New GartaNia.Fundamentals.Model.Providers.Database.Signing.SignerRole(Provider:=Me)
                End If
                Return _SignerRole
            End Get
        End Property
#End Region
#Region "SigningMessage"
        Private _SigningMessage As GartaNia.Fundamentals.Model.Providers.Database.Signing.SigningMessage
        Public Overrides ReadOnly Property SigningMessage As Providers.Signing.SigningMessage
            Get
                If _SigningMessage Is Nothing Then
                    _SigningMessage = New GartaNia.Fundamentals.Model.Providers.Database.Signing.SigningMessage(Provider:=Me)
                End If
                Return _SigningMessage
            End Get
        End Property
#End Region

#End Region
#Region "API"

#Region "APIApplication"
        Private _APIApplication As GartaNia.Fundamentals.Model.Providers.Database.API.APIApplication
        Public Overrides ReadOnly Property APIApplication As Providers.API.APIApplication
            Get
                If _APIApplication Is Nothing Then
                    _APIApplication = New GartaNia.Fundamentals.Model.Providers.Database.API.APIApplication(Provider:=Me)
                End If
                Return _APIApplication
            End Get
        End Property
#End Region
#Region "APIUser"
        ''' <summary>
        ''' The field _APIuser differs from the property APIUser only in case, which VB ignores.
        ''' </summary>
        Private _APIuser As GartaNia.Fundamentals.Model.Providers.Database.API.APIUser
        Public Overrides ReadOnly Property APIUser As Providers.API.APIUser
            Get
                If _APIuser Is Nothing Then
                    _APIuser = New GartaNia.Fundamentals.Model.Providers.Database.API.APIUser(Provider:=Me)
                End If
                Return _APIuser
            End Get
        End Property
#End Region

#End Region

#Region "DebugInfo"
        ''' <summary>
        ''' Defaults until set: DateTime.MinValue, Guid.Empty and an empty string.
        ''' </summary>
        Private _DebugDateCreate As DateTime = DateTime.MinValue
        Private _DebugGuid As Guid = New Guid
        Private _DebugInitialArguments As String = String.Empty
        ''' <summary>
        ''' Each call sets the creation time and a new Guid, then appends a block of text describing
        ''' the arguments. The values are read back through the Debug... properties and combined in
        ''' DebugGetInfo.
        ''' </summary>
        Private Sub DebugInitialize(identity As IIdentity, user As Model.Users.User, userName As String, Optional isAdmin As Boolean = False)
            Try
                ' DateTime.Now is local time; DebugGetInfo later formats it with the current
                ' culture.
                _DebugDateCreate = DateTime.Now
                ' Each call draws a new Guid, so the value differs from every other call in
                ' practice.
                _DebugGuid = Guid.NewGuid()
                If identity IsNot Nothing Then
                    ' Text is appended with +=, so a second call adds a second block instead of
                    ' replacing the first. Each block begins with a line break, so the text starts
                    ' with an empty line.
                    _DebugInitialArguments += vbCrLf + String.Format("DebugInitialArguments: identity: {0}", identity.Name)
                Else
                    _DebugInitialArguments += vbCrLf + "DebugInitialArguments: identity is null"
                End If
                If user IsNot Nothing Then
                    ' If reading any of these user members throws, the Catch below ends the
                    ' method, and the lines already appended stay in the field.
                    _DebugInitialArguments += vbCrLf + String.Format("userId: {0}, account: {1}, language: {2}", user.UserId, user.Account, user.Language.ToString)
                Else
                    _DebugInitialArguments += vbCrLf + "user is null"
                End If
                ' Nothing and "" are both reported as "userName: empty".
                If Not String.IsNullOrEmpty(userName) Then
                    _DebugInitialArguments += vbCrLf + String.Format("userName: {0}", userName)
                Else
                    _DebugInitialArguments += vbCrLf + "userName: empty"
                End If
                ' Boolean formatting gives True or False in this line.
                _DebugInitialArguments += vbCrLf + String.Format("isAdmin: {0}", isAdmin)
            Catch ex As Exception
                'This can save life (globally)
            End Try
        End Sub

        Public ReadOnly Property DebugDateCreate As DateTime
            Get
                Return _DebugDateCreate
            End Get
        End Property
        Public ReadOnly Property DebugGuid As Guid
            Get
                Return _DebugGuid
            End Get
        End Property
        Public ReadOnly Property DebugInitialArguments As String
            Get
                Return _DebugInitialArguments
            End Get
        End Property
        Private _DebugGetInfo As String = String.Empty
        ''' <summary>
        ''' Built on the first read and cached. Because AppendLine always adds text, the result is
        ''' never empty after a successful build, so later changes to the debug fields do not show.
        ''' If building throws, the field stays empty and the next read tries again.
        ''' </summary>
        Public ReadOnly Property DebugGetInfo As String
            Get
                If String.IsNullOrEmpty(_DebugGetInfo) Then
                    Try
                        Dim sb As New System.Text.StringBuilder
                        ' DebugInitialArguments starts with a line break when it has been filled,
                        ' so the cached text then begins with an empty line.
                        sb.AppendLine(Me.DebugInitialArguments)
                        ' "F" is the culture's full date and long time pattern. "N" below writes
                        ' the Guid as 32 hex digits without hyphens.
                        sb.AppendLine(Me.DebugDateCreate.ToString("F"))
                        sb.AppendLine(Me.DebugGuid.ToString("N"))
                        ' Assigned only after all three lines are built, so a failure part way
                        ' through leaves the field empty and nothing partial is cached.
                        _DebugGetInfo = sb.ToString
                    Catch ex As Exception
                        'This can save life (globally)
                    End Try
                End If
                Return _DebugGetInfo
            End Get
        End Property
#End Region

#Region "WebHook"
        Private _WebHook As GartaNia.Fundamentals.Model.Providers.Database.WebHook.WebHook
        Public Overrides ReadOnly Property WebHook As Providers.WebHook.WebHook
            Get
                If _WebHook Is Nothing Then
                    ' The WebHook, WebHookEvent and PublishedToOneDriveItem handlers pass Me
                    ' positionally and name their types in full.
                    _WebHook = New GartaNia.Fundamentals.Model.Providers.Database.WebHook.WebHook(Me)
                End If
                Return _WebHook
            End Get
        End Property
#End Region
#Region "WebHookEvent"
        Private _WebHookEvent As GartaNia.Fundamentals.Model.Providers.Database.WebHook.WebHookEvent
        Public Overrides ReadOnly Property WebHookEvent As Providers.WebHook.WebHookEvent
            Get
                If _WebHookEvent Is Nothing Then
                    _WebHookEvent = New GartaNia.Fundamentals.Model.Providers.Database.WebHook.WebHookEvent(Me)
                End If
                Return _WebHookEvent
            End Get
        End Property
#End Region
#Region "PublishedToOneDriveItem"
        Private _PublishedToOneDriveItem As GartaNia.Fundamentals.Model.Providers.Database.OneDrive.PublishedToOneDriveItem
        Public Overrides ReadOnly Property PublishedToOneDriveItem As Providers.OneDrive.PublishedToOneDriveItem
            Get
                If _PublishedToOneDriveItem Is Nothing Then
                    _PublishedToOneDriveItem = New GartaNia.Fundamentals.Model.Providers.Database.OneDrive.PublishedToOneDriveItem(Me)
                End If
                Return _PublishedToOneDriveItem
            End Get
        End Property
#End Region
#Region "ConversationV2"
        Private _ConversationV2 As Providers.ConversationV2.Conversation
        Public Overrides ReadOnly Property ConversationV2 As Providers.ConversationV2.Conversation
            Get
                If _ConversationV2 Is Nothing Then
                    ' Built from the Database.ConversationV2 namespace, which is not among this
                    ' file's Imports, and stored in a field typed as the Providers.ConversationV2
                    ' base. It is independent of the first Conversation handler.
                    _ConversationV2 = New GartaNia.Fundamentals.Model.Providers.Database.ConversationV2.Conversation(Me)
                End If
                Return _ConversationV2
            End Get
        End Property
#End Region

#Region "Base Classes"
        ''' <summary>
        ''' Base for typed wrappers over a SqlDataReader. Derived classes cache column ordinals once
        ''' in GetOrdinal and read by ordinal for each row.
        ''' </summary>
        Friend MustInherit Class StoredProcedureWrapperBase
            Implements IDisposable
            ''' <summary>
            ''' Created in the constructor for each wrapper. Close and Dispose act on it, and every
            ''' typed getter below reads through it.
            ''' </summary>
            Protected GartaNiaDB As GartaNiaDb
            ''' <summary>
            ''' The reader is assigned before GetOrdinal runs, so GetOrdinal can already resolve
            ''' columns on it. The reader must be open and positioned on a result set that has the
            ''' expected columns.
            ''' </summary>
            Public Sub New(SQLDataReader As Microsoft.Data.SqlClient.SqlDataReader)
                ' A fresh GartaNiaDb for each wrapper, so two wrappers never share reader state.
                GartaNiaDB = New GartaNiaDb
                GartaNiaDB.SQLDataReader = SQLDataReader
                ' This must come after the reader is assigned, because the derived override
                ' resolves ordinals against that reader.
                GetOrdinal()
            End Sub

            ''' <summary>
            ''' Called from the base constructor, before the derived class's own constructor body
            ''' and field initializers run. Ordinal fields set here must not have initializers, or
            ''' they are overwritten afterwards.
            ''' </summary>
            Protected MustOverride Overloads Sub GetOrdinal()

            ''' <summary>
            ''' The ordinal of the named column of the wrapper's reader.
            ''' </summary>
            Protected Overloads Function GetOrdinal(ByVal columnName As String) As Integer
                Return GartaNiaDB.SQLDataReader.GetOrdinal(columnName)
            End Function

            Public Function Read() As Boolean
                ' Moves to the next row. Ordinals found in GetOrdinal stay valid for every row of
                ' the same result set.
                Return GartaNiaDB.SQLDataReader.Read()
            End Function

            ''' <summary>
            ''' Closes the reader, not any connection the caller opened for it.
            ''' </summary>
            Public Sub Close()
                ' Guarded against Nothing, and GartaNiaDb.Close skips a reader that is already
                ' closed, so calling Close and then Dispose does no harm.
                If GartaNiaDB IsNot Nothing Then GartaNiaDB.Close()
            End Sub

            ''' <summary>
            ''' Closes the reader, as Close does, so that a wrapper can stand in a Using block.
            ''' </summary>
            Public Sub Dispose() Implements IDisposable.Dispose
                ' In a Using block this runs even when reading throws, so the reader is still
                ' closed.
                Close()
            End Sub

            ''' <summary>
            ''' SqlDataReader.GetOrdinal throws IndexOutOfRangeException for an unknown name. Use
            ''' this check in GetOrdinal for columns that only some result sets contain. The scan is
            ''' linear and the comparison is case-insensitive under the invariant culture.
            ''' </summary>
            Public Shared Function ContainsColumn(ByVal dr As System.Data.IDataRecord, ByVal columnName As String) As Boolean
                ' Example: with columns UserId and Name, "userid" matches and "User" does not. A
                ' record with no columns returns False without looping.
                For i As Integer = 0 To dr.FieldCount - 1
                    If dr.GetName(i).Equals(columnName, StringComparison.InvariantCultureIgnoreCase) Then
                        Return True
                    End If
                Next
                Return False
            End Function


            ''' <summary>
            ''' The wrapper's reader and typed column getters by ordinal, for the wrappers that read
            ''' the row directly instead of through GartaNiaDB; each hands on to GartaNiaDB.
            ''' </summary>
            Protected ReadOnly Property SQLDataReader As Microsoft.Data.SqlClient.SqlDataReader
                Get
                    ' Gives derived wrappers the raw reader for anything the typed getters below
                    ' do not cover.
                    Return GartaNiaDB.SQLDataReader
                End Get
            End Property

            Protected Function GetInteger(ByVal fieldOrdinal As Integer) As Integer
                ' Each getter hands the ordinal straight to GartaNiaDB. The forms without a
                ' fallback use GartaNiaDb's own defaults, such as 0, "" or False.
                Return GartaNiaDB.GetInteger(fieldOrdinal)
            End Function

            Protected Function GetInteger(ByVal fieldOrdinal As Integer, ByVal nullValue As Integer) As Integer
                Return GartaNiaDB.GetInteger(fieldOrdinal, nullValue)
            End Function

            Protected Function GetIntegerButZeroNotConsiderAsNull(ByVal fieldOrdinal As Integer, ByVal nullValue As Integer) As Integer
                Return GartaNiaDB.GetIntegerButZeroNotConsiderAsNull(fieldOrdinal, nullValue)
            End Function

            Protected Function [GetString](ByVal fieldOrdinal As Integer) As String
                Return GartaNiaDB.GetString(fieldOrdinal)
            End Function

            Protected Function [GetString](ByVal fieldOrdinal As Integer, ByVal nullValue As String) As String
                Return GartaNiaDB.GetString(fieldOrdinal, nullValue)
            End Function

            Protected Function GetBoolean(ByVal fieldOrdinal As Integer) As Boolean
                Return GartaNiaDB.GetBoolean(fieldOrdinal)
            End Function

            Protected Function GetBoolean(ByVal fieldOrdinal As Integer, ByVal nullValue As Boolean) As Boolean
                Return GartaNiaDB.GetBoolean(fieldOrdinal, nullValue)
            End Function

            Protected Function GetDateTime(ByVal fieldOrdinal As Integer) As DateTime
                ' NULL comes back as DateTime.MinValue here; use GetDateTimeNullable where NULL
                ' must stay distinguishable.
                Return GartaNiaDB.GetDateTime(fieldOrdinal)
            End Function

            Protected Function GetDateTimeNullable(ByVal fieldOrdinal As Integer) As DateTime?
                Return GartaNiaDB.GetDateTimeNullable(fieldOrdinal)
            End Function

            Protected Function GetDouble(ByVal fieldOrdinal As Integer) As Double
                Return GartaNiaDB.GetDouble(fieldOrdinal)
            End Function

            Protected Function GetDecimal(ByVal fieldOrdinal As Integer) As Decimal
                Return GartaNiaDB.GetDecimal(fieldOrdinal)
            End Function

            Protected Function GetLong(ByVal fieldOrdinal As Integer) As Long
                Return GartaNiaDB.GetLong(fieldOrdinal)
            End Function

            Protected Function GetGuid(ByVal fieldOrdinal As Integer) As Guid
                Return GartaNiaDB.GetGuid(fieldOrdinal)
            End Function

            Protected Function GetByteArray(ByVal fieldOrdinal As Integer) As Byte()
                Return GartaNiaDB.GetByteArray(fieldOrdinal)
            End Function

        End Class

        ''' <summary>
        ''' Typed access to the current row of a SqlDataReader. Each getter has name and ordinal
        ''' overloads; the NullValue argument, where given, is the fallback passed to the conversion
        ''' helper for database NULL.
        ''' </summary>
        Friend Class GartaNiaDb
            ''' <summary>
            ''' Every getter reads the current row of this reader, so Read must have returned True
            ''' before any getter is called.
            ''' </summary>
            Private _SQLDataReader As Microsoft.Data.SqlClient.SqlDataReader
            Public Property SQLDataReader() As Microsoft.Data.SqlClient.SqlDataReader
                Get
                    Return _SQLDataReader
                End Get
                Set(ByVal Value As Microsoft.Data.SqlClient.SqlDataReader)
                    _SQLDataReader = Value
                End Set
            End Property

            ''' <summary>
            ''' Looks up the ordinal by name on every call. Prefer the ordinal overload inside row
            ''' loops.
            ''' </summary>
            Public Function GetDateTime(ByVal FieldName As String) As DateTime
                ' Resolves the name to an ordinal and then shares the NULL handling of the ordinal
                ' overload.
                Return GetDateTime(SQLDataReader.GetOrdinal(FieldName))
            End Function
            Public Function GetDateTime(ByVal FieldOrdinal As Integer) As DateTime
                ' A database NULL returns Nothing, which for DateTime is DateTime.MinValue. NULL
                ' and 0001-01-01 therefore read the same; use GetDateTimeNullable to tell them
                ' apart.
                If Not _SQLDataReader.IsDBNull(FieldOrdinal) Then
                    Return _SQLDataReader(FieldOrdinal)
                Else
                    Return Nothing
                End If
            End Function
            ''' <summary>
            ''' Returns Nothing (no value) for a database NULL instead of DateTime.MinValue.
            ''' </summary>
            Public Function GetDateTimeNullable(ByVal fieldOrdinal As Integer) As DateTime?
                If Not _SQLDataReader.IsDBNull(fieldOrdinal) Then
                    ' The explicit CType converts the boxed column value, which is then wrapped as
                    ' a DateTime? holding a value.
                    Return CType(_SQLDataReader(fieldOrdinal), DateTime)
                Else
                    Return Nothing
                End If
            End Function

            ''' <summary>
            ''' The name-based indexer throws IndexOutOfRangeException when the result set has no
            ''' such column. No default value is returned in that case.
            ''' </summary>
            Public Function [GetString](ByVal FieldName As String) As String
                ' The one-argument form passes "" as the fallback, so it and GetString(name, "")
                ' behave the same.
                Return GartaNia.Fundamentals.General.Null2Str(SQLDataReader(FieldName), "")
            End Function
            Public Function [GetString](ByVal FieldName As String, ByVal NullValue As String) As String
                Return GartaNia.Fundamentals.General.Null2Str(SQLDataReader(FieldName), NullValue)
            End Function
            Public Function [GetString](ByVal FieldOrdinal As Integer) As String
                ' Forwards to the two-argument overload with "" as the fallback.
                Return [GetString](FieldOrdinal, "")
            End Function
            Public Function [GetString](ByVal FieldOrdinal As Integer, ByVal NullValue As String) As String
                Return GartaNia.Fundamentals.General.Null2Str(_SQLDataReader(FieldOrdinal), NullValue)
            End Function

            Public Function GetInteger(ByVal FieldName As String) As Integer
                ' Uses 0 as the fallback; the ordinal overload below does the same.
                Return GartaNia.Fundamentals.General.Null2Int(SQLDataReader(FieldName), 0)
            End Function
            Public Function GetInteger(ByVal FieldName As String, ByVal NullValue As Integer) As Integer
                Return GartaNia.Fundamentals.General.Null2Int(SQLDataReader(FieldName), NullValue)
            End Function
            Public Function GetInteger(ByVal FieldOrdinal As Integer) As Integer
                Return GetInteger(FieldOrdinal, 0)
            End Function
            Public Function GetInteger(ByVal FieldOrdinal As Integer, ByVal NullValue As Integer) As Integer
                Return GartaNia.Fundamentals.General.Null2Int(_SQLDataReader(FieldOrdinal), NullValue)
            End Function
            Public Function GetIntegerButZeroNotConsiderAsNull(ByVal FieldOrdinal As Integer, ByVal NullValue As Integer) As Integer
                ' Forwards to its own conversion helper with the fallback the caller gives; there
                ' is no overload without a fallback.
                Return GartaNia.Fundamentals.General.Null2IntButZeroNotConsiderAsNull(_SQLDataReader(FieldOrdinal), NullValue)
            End Function

            Public Function GetShort(ByVal FieldName As String) As Short
                Return GartaNia.Fundamentals.General.Null2Short(SQLDataReader(FieldName), 0)
            End Function
            Public Function GetShort(ByVal FieldName As String, ByVal NullValue As Short) As Short
                Return GartaNia.Fundamentals.General.Null2Short(SQLDataReader(FieldName), NullValue)
            End Function
            Public Function GetShort(ByVal FieldOrdinal As Integer) As Short
                ' Forwards with 0 as the Short fallback.
                Return GetShort(FieldOrdinal, 0)
            End Function
            Public Function GetShort(ByVal FieldOrdinal As Integer, ByVal NullValue As Short) As Short
                Return GartaNia.Fundamentals.General.Null2Short(_SQLDataReader(FieldOrdinal), NullValue)
            End Function

            Public Function GetBoolean(ByVal FieldName As String) As Boolean
                Return GartaNia.Fundamentals.General.Null2Bool(SQLDataReader(FieldName), False)
            End Function
            Public Function GetBoolean(ByVal FieldName As String, ByVal NullValue As Boolean) As Boolean
                Return GartaNia.Fundamentals.General.Null2Bool(SQLDataReader(FieldName), NullValue)
            End Function
            Public Function GetBoolean(ByVal FieldOrdinal As Integer) As Boolean
                ' Forwards with False as the fallback.
                Return GetBoolean(FieldOrdinal, False)
            End Function
            Public Function GetBoolean(ByVal FieldOrdinal As Integer, ByVal NullValue As Boolean) As Boolean
                Return GartaNia.Fundamentals.General.Null2Bool(_SQLDataReader(FieldOrdinal), NullValue)
            End Function

            Public Function GetDecimal(ByVal FieldOrdinal As Integer) As Decimal
                ' Forwards with 0 as the Decimal fallback. Decimal getters exist only for
                ' ordinals, not for column names.
                Return GetDecimal(FieldOrdinal, 0)
            End Function
            Public Function GetDecimal(ByVal FieldOrdinal As Integer, ByVal NullValue As Decimal) As Decimal
                Return GartaNia.Fundamentals.General.Null2Dcml(_SQLDataReader(FieldOrdinal), NullValue)
            End Function

            Public Function GetDouble(ByVal FieldName As String) As Double
                Return GartaNia.Fundamentals.General.Null2Dbl(SQLDataReader(FieldName), 0)
            End Function
            Public Function GetDouble(ByVal FieldName As String, ByVal NullValue As Double) As Double
                Return GartaNia.Fundamentals.General.Null2Dbl(SQLDataReader(FieldName), NullValue)
            End Function
            Public Function GetDouble(ByVal FieldOrdinal As Integer) As Double
                ' Forwards with 0 as the Double fallback.
                Return GetDouble(FieldOrdinal, 0)
            End Function
            Public Function GetDouble(ByVal FieldOrdinal As Integer, ByVal NullValue As Double) As Double
                Return GartaNia.Fundamentals.General.Null2Dbl(_SQLDataReader(FieldOrdinal), NullValue)
            End Function

            ''' <summary>
            ''' For text columns that hold formatted numbers. The raw value is normalised by
            ''' FixObjectForConvertingToDouble before the conversion.
            ''' </summary>
            Public Function GetDoubleFromString(ByVal FieldName As String) As Double
                ' The raw value is cleaned of separators before Null2Dbl receives it, unlike the
                ' plain GetDouble overloads, which pass it through as read.
                Return GartaNia.Fundamentals.General.Null2Dbl(FixObjectForConvertingToDouble(SQLDataReader(FieldName)), 0)
            End Function
            Public Function GetDoubleFromString(ByVal FieldName As String, ByVal NullValue As Double) As Double
                Return GartaNia.Fundamentals.General.Null2Dbl(FixObjectForConvertingToDouble(SQLDataReader(FieldName)), NullValue)
            End Function
            Public Function GetDoubleFromString(ByVal FieldOrdinal As Integer) As Double
                ' Forwards with 0 as the fallback to the ordinal overload that cleans the text.
                Return GetDoubleFromString(FieldOrdinal, 0)
            End Function
            Public Function GetDoubleFromString(ByVal FieldOrdinal As Integer, ByVal NullValue As Double) As Double
                Return GartaNia.Fundamentals.General.Null2Dbl(FixObjectForConvertingToDouble(_SQLDataReader(FieldOrdinal)), NullValue)
            End Function
            ''' <summary>
            ''' Prepares a formatted number string for conversion. It removes spaces, non-breaking
            ''' spaces, the current culture's currency group separator and whichever of "." or ","
            ''' is not that culture's decimal separator. With "," as decimal separator, "1.234,5"
            ''' becomes "1234,5"; with ".", "1,234.5" becomes "1234.5".
            ''' </summary>
            Private Function FixObjectForConvertingToDouble(ByVal stringObject As Object) As Object
                ' CStr turns the raw column value into text first, so a value that is not a string
                ' goes through its string form as well.
                Dim localString As String = CStr(stringObject)
                localString = localString.Replace(" ", "")
                localString = localString.Replace(ChrW(160), "") 'Because some number separators are changed to white space by .NET functions
                Dim currentCulture = System.Globalization.CultureInfo.CurrentCulture
                ' The current culture is read at call time, so the result depends on the thread
                ' culture of the caller.
                localString = localString.Replace(currentCulture.NumberFormat.CurrencyGroupSeparator, "")
                ' Input must use the culture's own decimal separator. Under a culture whose
                ' decimal separator is ",", the text "1.5" becomes "15".
                If currentCulture.NumberFormat.CurrencyDecimalSeparator = "," Then
                    ' Example under a culture whose decimal separator is ",": "1 234,50" becomes
                    ' "1234,50".
                    localString = localString.Replace(".", "")
                ElseIf currentCulture.NumberFormat.CurrencyDecimalSeparator = "." Then
                    ' Example under a culture whose decimal separator is ".": "12,345.6" becomes
                    ' "12345.6".
                    localString = localString.Replace(",", "")
                End If
                ' Under a culture that uses neither "." nor "," as decimal separator, both
                ' branches are skipped and those characters stay.
                Return localString
            End Function

            Public Function GetLong(ByVal FieldName As String) As Long
                Return GartaNia.Fundamentals.General.Null2Lng(SQLDataReader(FieldName), 0)
            End Function
            Public Function GetLong(ByVal FieldName As String, ByVal NullValue As Long) As Long
                Return GartaNia.Fundamentals.General.Null2Lng(SQLDataReader(FieldName), NullValue)
            End Function
            Public Function GetLong(ByVal FieldOrdinal As Integer) As Long
                ' Forwards with 0 as the Long fallback.
                Return GetLong(FieldOrdinal, 0)
            End Function
            Public Function GetLong(ByVal FieldOrdinal As Integer, ByVal NullValue As Long) As Long
                Return GartaNia.Fundamentals.General.Null2Lng(_SQLDataReader(FieldOrdinal), NullValue)
            End Function

            Public Function GetByteArray(ByVal fieldName As String) As Byte()
                Return GartaNia.Fundamentals.General.Null2ByteArray(SQLDataReader(fieldName))
            End Function
            Public Function GetByteArray(ByVal fieldName As String, ByVal nullValue As Byte()) As Byte()
                Return GartaNia.Fundamentals.General.Null2ByteArray(SQLDataReader(fieldName))
            End Function
            Public Function GetByteArray(ByVal fieldOrdinal As Integer) As Byte()
                Return GartaNia.Fundamentals.General.Null2ByteArray(SQLDataReader(fieldOrdinal))
            End Function
            Public Function GetByteArray(ByVal fieldOrdinal As Integer, ByVal nullValue As Byte()) As Byte()
                Return GartaNia.Fundamentals.General.Null2ByteArray(SQLDataReader(fieldOrdinal))
            End Function

            Public Function GetGuid(ByVal fieldName As String) As Guid
                Return GartaNia.Fundamentals.General.Null2Guid(SQLDataReader(fieldName))
            End Function
            Public Function GetGuid(ByVal fieldName As String, ByVal nullValue As Guid) As Guid
                Return GartaNia.Fundamentals.General.Null2Guid(SQLDataReader(fieldName))
            End Function
            Public Function GetGuid(ByVal fieldOrdinal As Integer) As Guid
                Return GartaNia.Fundamentals.General.Null2Guid(SQLDataReader(fieldOrdinal))
            End Function
            Public Function GetGuid(ByVal fieldOrdinal As Integer, ByVal nullValue As Guid) As Guid
                Return GartaNia.Fundamentals.General.Null2Guid(SQLDataReader(fieldOrdinal))
            End Function

            Public Function Read() As Boolean
                ' The same reader as the wrapper's Read; there is no separate cursor.
                Return SQLDataReader.Read()
            End Function

            Public Sub Close()
                ' Null-checked, and skips a reader that is already closed, so it can be called
                ' more than once.
                If SQLDataReader IsNot Nothing AndAlso SQLDataReader.IsClosed = False Then SQLDataReader.Close()
            End Sub
        End Class

        ''' <summary>
        ''' Runs the user-information refresh loop on a thread of its own and reports through three
        ''' events. Provider handles them with Shared handlers, so the engine itself holds no cached
        ''' data.
        ''' </summary>
        Private Class CacheEngine

            ''' <summary>
            ''' Handlers set TimeOut in seconds. The engine presets it to 60 before raising the
            ''' event.
            ''' </summary>
            Public Class TimeOutValueNeededEventArgs
                Inherits EventArgs

                Private _TimeOut As Integer
                Private _Provider As Provider

                Public Sub New(ByVal provider As Provider)
                    _Provider = provider
                End Sub

                ''' <summary>
                ''' Handlers write this value, and StartThread reads it after RaiseEvent returns.
                ''' This works because the same args object is handed by reference to every handler.
                ''' </summary>
                Public Property TimeOut() As Integer
                    Get
                        Return _TimeOut
                    End Get
                    Set(ByVal value As Integer)
                        _TimeOut = value
                    End Set
                End Property

                ''' <summary>
                ''' The engine's provider, set in the constructor; the Provider handler for this
                ''' event does not read it.
                ''' </summary>
                Public ReadOnly Property Provider() As Provider
                    Get
                        Return _Provider
                    End Get
                End Property

            End Class

            Public Class LoadChangedEventArgs
                Inherits EventArgs

                ''' <summary>
                ''' Start of the change window in SQL Server time, i.e. the server time taken before
                ''' the previous load.
                ''' </summary>
                Private _LastLoadTime As DateTime
                Private _Provider As Provider

                ''' <summary>
                ''' Created on each pass with the engine's current LastLoadTime.
                ''' </summary>
                Public Sub New(ByVal provider As Provider, ByVal lastLoadTime As DateTime)
                    _LastLoadTime = lastLoadTime
                    _Provider = provider
                End Sub

                ''' <summary>
                ''' The setter is public, but the engine builds a new args object each pass, so a
                ''' handler changing it does not affect the engine's own LastLoadTime.
                ''' </summary>
                Public Property LastLoadTime() As DateTime
                    Get
                        Return _LastLoadTime
                    End Get
                    Set(ByVal value As DateTime)
                        _LastLoadTime = value
                    End Set
                End Property

                ''' <summary>
                ''' The handler reaches UserInformation through this provider, which is always the
                ''' engine's creating provider.
                ''' </summary>
                Public ReadOnly Property Provider() As Provider
                    Get
                        Return _Provider
                    End Get
                End Property

            End Class

            ''' <summary>
            ''' Raised once when the cache thread starts, before any change polling.
            ''' </summary>
            Public Class LoadAllEventArgs
                Inherits EventArgs

                Private _Provider As Provider

                Public Sub New(ByVal provider As Provider)
                    _Provider = provider
                End Sub

                ''' <summary>
                ''' OnLoadAll casts this provider's UserInformation to the Database type before
                ''' loading.
                ''' </summary>
                Public ReadOnly Property Provider() As Provider
                    Get
                        Return _Provider
                    End Get
                End Property

            End Class

            Private _Provider As Provider

            ''' <summary>
            ''' The provider given here goes into every event args object and supplies the
            ''' connection string for the server-time queries.
            ''' </summary>
            Public Sub New(ByVal provider As Provider)
                _Provider = provider
            End Sub

            ''' <summary>
            ''' Raised before each sleep. With no handler attached, the engine keeps its own
            ''' 60-second default.
            ''' </summary>
            Public Event TimeOutValueNeeded(ByVal sender As Object, ByVal e As TimeOutValueNeededEventArgs)
            ''' <summary>
            ''' Raised after each sleep, carrying the start of the change window taken from
            ''' LastLoadTime.
            ''' </summary>
            Public Event LoadChanged(ByVal sender As Object, ByVal e As LoadChangedEventArgs)
            ''' <summary>
            ''' Raised once for each run of the thread, before the loop starts.
            ''' </summary>
            Public Event LoadAll(ByVal sender As Object, ByVal e As LoadAllEventArgs)

            ''' <summary>
            ''' One dedicated thread per engine. Its loop ends when it no longer reports Running.
            ''' </summary>
            Private CacheThread As New Threading.Thread(AddressOf StartThread)

            ''' <summary>
            ''' Written only on the cache thread: once at start, then after each pass that
            ''' completes.
            ''' </summary>
            Private LastLoadTime As DateTime

            ''' <summary>
            ''' Starts the thread only when it is unstarted or stopped. Calling Start while it is
            ''' already running does nothing.
            ''' </summary>
            Public Sub Start()
                If CacheThread.ThreadState = Threading.ThreadState.Stopped OrElse CacheThread.ThreadState = Threading.ThreadState.Unstarted Then
                    CacheThread.Start()
                End If
            End Sub

            Public Sub [Stop]()
                If CacheThread.ThreadState = Threading.ThreadState.Running OrElse CacheThread.ThreadState = Threading.ThreadState.Suspended Then
                    CacheThread.Abort()
                End If
            End Sub

            Public Sub Restart()
                ' Stop followed by Start, on the same thread object.
                [Stop]()
                Start()
            End Sub

            ''' <summary>
            ''' Loop run on the cache thread. It does one full load, then each timeout period loads
            ''' only the users changed since the previous pass. Both time stamps come from SQL
            ''' Server, so the change window is measured in server time and the client clock plays
            ''' no part.
            ''' </summary>
            Private Sub StartThread()
                ' The time is taken before the full load starts. The first change query therefore
                ' also covers rows changed while LoadAll was still reading, so they overlap rather
                ' than fall into a gap.
                LastLoadTime = GetSqlServerTime()
                ' Raised synchronously, so the loop below does not start until every LoadAll
                ' handler has returned.
                RaiseEvent LoadAll(Me, New LoadAllEventArgs(_Provider))
                ' Compared with "=", so the loop goes on only while the state is exactly Running.
                ' The thread is not made a background thread here, so no Background flag is
                ' combined into that state.
                Do While CacheThread.ThreadState = Threading.ThreadState.Running
                    Try
                        ' A new args object each pass, so a TimeOut set by a handler in one pass
                        ' does not carry into the next.
                        Dim e As New TimeOutValueNeededEventArgs(_Provider)
                        ' The engine's own default is 60 seconds. The Provider handler overwrites
                        ' it with the shared UserInformationCacheTimeOut, which is 10 unless set
                        ' otherwise.
                        e.TimeOut = 60
                        ' Raised on the cache thread, so the handler sees the latest Shared
                        ' timeout at this moment.
                        RaiseEvent TimeOutValueNeeded(Me, e)
                        ' The timeout is in seconds and Sleep takes milliseconds, so the default
                        ' of 10 becomes 10,000 ms.
                        Threading.Thread.Sleep(e.TimeOut * 1000)
                        ' The next window's start is read before the change query runs. A row
                        ' changed while LoadChanged is executing is then fetched again on the next
                        ' pass instead of being missed.
                        Dim CurrentTime As DateTime = GetSqlServerTime()
                        RaiseEvent LoadChanged(Me, New LoadChangedEventArgs(_Provider, LastLoadTime))
                        ' The window start moves forward only after LoadChanged returns. If
                        ' anything above throws, the catch leaves LastLoadTime where it was and
                        ' the next pass asks again from the same point.
                        LastLoadTime = CurrentTime
                    Catch ex As Exception
                    End Try
                Loop
            End Sub

            ''' <summary>
            ''' Reads the current server time through the Cache_GetSQLServerDateTime output
            ''' parameter. It opens a fresh connection on the creating provider's connection string
            ''' and closes it on every call.
            ''' </summary>
            Private Function GetSqlServerTime() As DateTime
                ' A new connection on every call. SqlClient pools connections by default, so this
                ' normally reuses a pooled physical connection.
                Dim SQLConnection As New Microsoft.Data.SqlClient.SqlConnection(_Provider.ConnectionString)
                Dim SQLCommand As New Microsoft.Data.SqlClient.SqlCommand("Cache_GetSQLServerDateTime", SQLConnection)
                ' The parameter is SQL datetime, so the returned time carries that type's
                ' precision, about 3.33 ms (values end in .000, .003 or .007 s).
                SQLCommand.Parameters.Add("@DateTime", System.Data.SqlDbType.DateTime).Direction = System.Data.ParameterDirection.Output
                ' Runs as a stored procedure, so the command text is the procedure's name and the
                ' server time comes back through the output parameter, not a result set.
                SQLCommand.CommandType = System.Data.CommandType.StoredProcedure
                Try
                    SQLConnection.Open()
                    ' ExecuteNonQuery is used because the only value wanted is the output
                    ' parameter; no rows are read.
                    SQLCommand.ExecuteNonQuery()
                Catch ex As Exception
                Finally
                    ' Runs in Finally, so the connection is closed whether or not the procedure
                    ' succeeded.
                    SQLConnection.Close()
                End Try
                ' Output parameter values stay on the parameter after the connection is closed, so
                ' reading it after the Finally block still sees what ExecuteNonQuery returned.
                Return CDate(SQLCommand.Parameters("@DateTime").Value)
            End Function

        End Class

#End Region

    End Class

End Namespace
