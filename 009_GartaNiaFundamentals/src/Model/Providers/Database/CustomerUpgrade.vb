' Persists customer upgrade records to SQL Server through stored procedures and rebuilds them from
' result sets. Save sends each editable field as a parameter to CustomerUpgrade_Save and returns
' the procedure's return value. LoadAll, LoadById and LoadAvailableApplicationTypes each get an
' open SqlDataReader from a private _DR helper, wrap it in a nested reader class that maps column
' names to ordinals, and copy each row into a model object or enum list. Readers are opened with
' CommandBehavior.CloseConnection, so the connection stays open until the loader closes the
' wrapper in its Finally block. The two row-mapping wrappers read the same columns and must change
' together.
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Model.LicenseManager

Namespace Model.Providers.Database
    ''' <summary>
    ''' Database-backed implementation of the operations declared by Providers.CustomerUpgrade. It
    ''' declares no fields of its own, opens a new SqlConnection for every call, and gets its
    ''' connection string only through DatabaseProvider.
    ''' </summary>
    Public Class CustomerUpgrade
        Inherits Providers.CustomerUpgrade

        ''' <summary>
        ''' Takes the database Provider specifically, so that DatabaseProvider can later cast the
        ''' inherited Provider back to this type and read its connection string.
        ''' </summary>
        Public Sub New(ByVal provider As Fundamentals.Model.Providers.Database.Provider)
            MyBase.New(provider)

        End Sub

        ''' <summary>
        ''' Typed view of the inherited Provider. The constructor only accepts a database Provider,
        ''' which is what this cast expects Me.Provider to be; every query in this class takes its
        ''' ConnectionString from here.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider As Provider
            Get
                Return CType(Me.Provider, Provider)
            End Get
        End Property

        Public Overrides Function Save(ByVal customerUpgrade As GartaNia.Fundamentals.Model.LicenseManager.CustomerUpgrade) As Integer
            Dim CN As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim CM As New SqlCommand("CustomerUpgrade_Save", CN)
            Try
                With customerUpgrade
                    ' Parameter names and types must match the procedure's signature. Application
                    ' and Stage are enum values sent as Int, and the declared NVarChar sizes (50
                    ' here, 255 for the move description) limit how much text each parameter
                    ' carries.
                    CM.Parameters.Add("@CustomerUpgradeId", SqlDbType.Int).Value = .CustomerUpgradeId
                    CM.Parameters.Add("@Application", SqlDbType.Int).Value = .Application
                    CM.Parameters.Add("@MaconomyAccount", SqlDbType.NVarChar, 50).Value = .MaconomyAccount
                    CM.Parameters.Add("@BookedByName", SqlDbType.NVarChar, 50).Value = .BookedByName
                    CM.Parameters.Add("@BookedByPhone", SqlDbType.NVarChar, 50).Value = .BookedByPhone
                    CM.Parameters.Add("@BookedByEmail", SqlDbType.NVarChar, 50).Value = .BookedByEmail
                    CM.Parameters.Add("@TechContactName", SqlDbType.NVarChar, 50).Value = .TechContactName
                    CM.Parameters.Add("@TechContactPhone", SqlDbType.NVarChar, 50).Value = .TechContactPhone
                    CM.Parameters.Add("@TechContactEmail", SqlDbType.NVarChar, 50).Value = .TechContactEmail
                    CM.Parameters.Add("@ExtraIISSites", SqlDbType.Int).Value = .ExtraIISSites
                    CM.Parameters.Add("@UpgradeOrdered", SqlDbType.Bit).Value = .UpgradeOrdered
                    CM.Parameters.Add("@PDFService", SqlDbType.Bit).Value = .PDFService
                    CM.Parameters.Add("@MobileService", SqlDbType.Bit).Value = .MobileService
                    CM.Parameters.Add("@VideoService", SqlDbType.Bit).Value = .VideoService
                    CM.Parameters.Add("@WorkflowService", SqlDbType.Bit).Value = .WorkflowService
                    CM.Parameters.Add("@GartaNiaPortalServer", SqlDbType.Bit).Value = .GartaNiaPortalServer
                    CM.Parameters.Add("@MoveServiceOrdered", SqlDbType.Bit).Value = .MoveServiceOrdered
                    ' The description is sent only when a move service is ordered; otherwise an
                    ' empty string replaces it. For example, MoveServiceOrdered False with a
                    ' leftover description of "old text" saves "", so text from a cancelled move
                    ' is not written.
                    CM.Parameters.Add("@MoveServiceDescription", SqlDbType.NVarChar, 255).Value = If(.MoveServiceOrdered, .MoveServiceDescription, String.Empty)
                    ' No size is given here, unlike the other text parameters, so SqlClient takes
                    ' the length from the value and the comment is not held to 50 characters.
                    CM.Parameters.Add("@CustomerComment", SqlDbType.NVarChar).Value = .CustomerComment
                    CM.Parameters.Add("@Booked", SqlDbType.Bit).Value = .Booked
                    CM.Parameters.Add("@LicenseId", SqlDbType.Int).Value = .LicenseId
                    CM.Parameters.Add("@UpgradeTimeSlotId", SqlDbType.Int).Value = .UpgradeTimeSlotId
                    CM.Parameters.Add("@Stage", SqlDbType.Int).Value = .Stage
                    CM.Parameters.Add("@UpgradeCost", SqlDbType.Int).Value = .UpgradeCost
                    CM.Parameters.Add("@Patch", SqlDbType.Bit).Value = .Patch
                    CM.Parameters.Add("@FreshDeskTicket", SqlDbType.NVarChar, 50).Value = .FreshDeskTicket
                End With

                ' ReturnValue direction makes this parameter receive the procedure's RETURN value
                ' instead of being sent as input. Its position after the inputs does not matter to
                ' SqlClient.
                CM.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                CM.CommandType = CommandType.StoredProcedure
                ' The connection opens only after all parameters are built, so it is held just for
                ' the execution itself.
                CN.Open()
                CM.ExecuteNonQuery()
                ' Value is an Object and is converted implicitly to the Integer return type. It is
                ' filled only once ExecuteNonQuery has completed.
                Return CM.Parameters("@ReturnId").Value

            Finally
                ' Runs on success and on any exception, so the connection is released even if the
                ' procedure or Open fails; Close on a connection that never opened does nothing.
                CN.Close()
            End Try
        End Function

        ''' <summary>
        ''' Reads every row of CustomerUpgrade_LoadAll into a new model object bound to the same
        ''' provider. An empty result gives an empty list, not Nothing.
        ''' </summary>
        Public Overrides Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.LicenseManager.CustomerUpgrade)
            Dim customerUpgrades As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.LicenseManager.CustomerUpgrade)
            ' Declared before the Try so the Finally can tell whether the wrapper was ever
            ' created.
            Dim DR As CustomerUpgradeLoadAll = Nothing
            Try
                ' The helper returns an already executed reader. The wrapper resolves the column
                ' ordinals through its GetOrdinal override.
                DR = New CustomerUpgradeLoadAll(CustomerUpgradeLoadAll_DR)

                ' Builds one model object per row, in the order the procedure returns them.
                While DR.Read
                    ' Each object is given DatabaseProvider, the same provider this class works
                    ' through.
                    Dim customerUpgrade As New GartaNia.Fundamentals.Model.LicenseManager.CustomerUpgrade(DatabaseProvider)
                    FillProperties(customerUpgrade, DR)
                    customerUpgrades.Add(customerUpgrade)
                End While

            Finally
                ' The wrapper's Close is the only cleanup for a reader that was opened with
                ' CommandBehavior.CloseConnection. It is skipped when the wrapper was never built.
                If DR IsNot Nothing Then DR.Close()
            End Try
            Return customerUpgrades
        End Function

        ''' <summary>
        ''' Copies one row into the model. It is a separate overload from the LoadById one because
        ''' the two wrapper classes are unrelated types with identical properties. A new column must
        ''' be added to both overloads, both wrappers and Save.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.LicenseManager.CustomerUpgrade, ByVal dr As CustomerUpgradeLoadAll)
            ObjectData.CustomerUpgradeId = dr.CustomerUpgradeId
            ' The stored integer is converted to the enum with CType. CType does not check that
            ' the number is a defined member, so an unknown value comes through as that number.
            ObjectData.Application = CType(dr.Application, ApplicationType)
            ObjectData.MaconomyAccount = dr.MaconomyAccount
            ObjectData.BookedDate = dr.BookedDate
            ObjectData.BookedByName = dr.BookedByName
            ObjectData.BookedByPhone = dr.BookedByPhone
            ObjectData.BookedByEmail = dr.BookedByEmail
            ObjectData.TechContactName = dr.TechContactName
            ObjectData.TechContactPhone = dr.TechContactPhone
            ObjectData.TechContactEmail = dr.TechContactEmail
            ObjectData.UpgradeOrdered = dr.UpgradeOrdered
            ObjectData.ExtraIISSites = dr.ExtraIISSites
            ObjectData.PDFService = dr.PDFService
            ObjectData.MobileService = dr.MobileService
            ObjectData.VideoService = dr.VideoService
            ObjectData.WorkflowService = dr.WorkflowService
            ObjectData.GartaNiaPortalServer = dr.GartaNiaPortalServer
            ObjectData.MoveServiceOrdered = dr.MoveServiceOrdered
            ObjectData.MoveServiceDescription = dr.MoveServiceDescription
            ObjectData.CustomerComment = dr.CustomerComment
            ObjectData.Booked = dr.Booked
            ObjectData.LicenseId = dr.LicenseId
            ObjectData.UpgradeTimeSlotId = dr.UpgradeTimeSlotId
            ' Stage uses the same unchecked integer-to-enum conversion as Application.
            ObjectData.Stage = CType(dr.Stage, CustomerUpgradeStage)
            ObjectData.UpgradeCost = dr.UpgradeCost
            ObjectData.Patch = dr.Patch
            ObjectData.FreshDeskTicket = dr.FreshDeskTicket
        End Sub

        ''' <summary>
        ''' Typed reader for the CustomerUpgrade_LoadAll result set. The base class holds the
        ''' SqlDataReader; this class records each column's ordinal and exposes one property per
        ''' column through the base GetInteger, GetString, GetBoolean and GetDateTime helpers.
        ''' </summary>
        Private Class CustomerUpgradeLoadAll
            Inherits Provider.StoredProcedureWrapperBase

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Each field holds a column ordinal, not a value. That is why all of them are Integer,
            ''' even for text, date and flag columns.
            ''' </summary>
            Private _CustomerUpgradeId As Integer
            Private _Application As Integer
            Private _MaconomyAccount As Integer
            Private _BookedDate As Integer
            Private _BookedByName As Integer
            Private _BookedByPhone As Integer
            Private _BookedByEmail As Integer
            Private _TechContactName As Integer
            Private _TechContactPhone As Integer
            Private _TechContactEmail As Integer
            Private _UpgradeOrdered As Integer
            Private _ExtraIISSites As Integer
            Private _PDFService As Integer
            Private _MobileService As Integer
            Private _VideoService As Integer
            Private _WorkflowService As Integer
            Private _GartaNiaPortalServer As Integer
            Private _MoveServiceOrdered As Integer
            Private _MoveServiceDescription As Integer
            Private _CustomerComment As Integer
            Private _Booked As Integer
            Private _LicenseId As Integer
            Private _UpgradeTimeSlotId As Integer
            Private _Stage As Integer
            Private _UpgradeCost As Integer
            Private _Patch As Integer
            Private _FreshDeskTicket As Integer

            ''' <summary>
            ''' Looks up each ordinal by column name. SqlDataReader.GetOrdinal throws
            ''' IndexOutOfRangeException if the procedure stops returning any of these names, so
            ''' renaming a column in the procedure breaks this method. The order of columns in the
            ''' result set does not matter.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _CustomerUpgradeId = SQLDataReader.GetOrdinal("CustomerUpgradeId")
                _Application = SQLDataReader.GetOrdinal("Application")
                _MaconomyAccount = SQLDataReader.GetOrdinal("MaconomyAccount")
                _BookedDate = SQLDataReader.GetOrdinal("BookedDate")
                _BookedByName = SQLDataReader.GetOrdinal("BookedByName")
                _BookedByPhone = SQLDataReader.GetOrdinal("BookedByPhone")
                _BookedByEmail = SQLDataReader.GetOrdinal("BookedByEmail")
                _TechContactName = SQLDataReader.GetOrdinal("TechContactName")
                _TechContactPhone = SQLDataReader.GetOrdinal("TechContactPhone")
                _TechContactEmail = SQLDataReader.GetOrdinal("TechContactEmail")
                _UpgradeOrdered = SQLDataReader.GetOrdinal("UpgradeOrdered")
                _ExtraIISSites = SQLDataReader.GetOrdinal("ExtraIISSites")
                _PDFService = SQLDataReader.GetOrdinal("PDFService")
                _MobileService = SQLDataReader.GetOrdinal("MobileService")
                _VideoService = SQLDataReader.GetOrdinal("VideoService")
                _WorkflowService = SQLDataReader.GetOrdinal("WorkflowService")
                _GartaNiaPortalServer = SQLDataReader.GetOrdinal("GartaNiaPortalServer")
                _MoveServiceOrdered = SQLDataReader.GetOrdinal("MoveServiceOrdered")
                _MoveServiceDescription = SQLDataReader.GetOrdinal("MoveServiceDescription")
                _CustomerComment = SQLDataReader.GetOrdinal("CustomerComment")
                _Booked = SQLDataReader.GetOrdinal("Booked")
                _LicenseId = SQLDataReader.GetOrdinal("LicenseId")
                _UpgradeTimeSlotId = SQLDataReader.GetOrdinal("UpgradeTimeSlotId")
                _Stage = SQLDataReader.GetOrdinal("Stage")
                _UpgradeCost = SQLDataReader.GetOrdinal("UpgradeCost")
                _Patch = SQLDataReader.GetOrdinal("Patch")
                _FreshDeskTicket = SQLDataReader.GetOrdinal("FreshDeskTicket")
            End Sub

            ''' <summary>
            ''' These properties read the current row at the stored ordinal. The callers in this
            ''' class use them only after Read has returned True.
            ''' </summary>
            Public ReadOnly Property CustomerUpgradeId As Integer
                Get
                    Return CInt(GetInteger(_CustomerUpgradeId))
                End Get
            End Property

            Public ReadOnly Property Application As Integer
                Get
                    Return CInt(GetInteger(_Application))
                End Get
            End Property

            Public ReadOnly Property MaconomyAccount As String
                Get
                    Return GetString(_MaconomyAccount)
                End Get
            End Property

            Public ReadOnly Property BookedDate As DateTime
                Get
                    Return GetDateTime(_BookedDate)
                End Get
            End Property

            Public ReadOnly Property BookedByName As String
                Get
                    Return GetString(_BookedByName)
                End Get
            End Property

            Public ReadOnly Property BookedByPhone As String
                Get
                    Return GetString(_BookedByPhone)
                End Get
            End Property

            Public ReadOnly Property BookedByEmail As String
                Get
                    Return GetString(_BookedByEmail)
                End Get
            End Property

            Public ReadOnly Property TechContactName As String
                Get
                    Return GetString(_TechContactName)
                End Get
            End Property

            Public ReadOnly Property TechContactPhone As String
                Get
                    Return GetString(_TechContactPhone)
                End Get
            End Property

            Public ReadOnly Property TechContactEmail As String
                Get
                    Return GetString(_TechContactEmail)
                End Get
            End Property

            Public ReadOnly Property UpgradeOrdered As Boolean
                Get
                    Return GetBoolean(_UpgradeOrdered)
                End Get
            End Property

            Public ReadOnly Property ExtraIISSites As Integer
                Get
                    Return CInt(GetInteger(_ExtraIISSites))
                End Get
            End Property

            Public ReadOnly Property PDFService As Boolean
                Get
                    Return GetBoolean(_PDFService)
                End Get
            End Property

            Public ReadOnly Property MobileService As Boolean
                Get
                    Return GetBoolean(_MobileService)
                End Get
            End Property

            Public ReadOnly Property VideoService As Boolean
                Get
                    Return GetBoolean(_VideoService)
                End Get
            End Property

            Public ReadOnly Property WorkflowService As Boolean
                Get
                    Return GetBoolean(_WorkflowService)
                End Get
            End Property

            Public ReadOnly Property GartaNiaPortalServer As Boolean
                Get
                    Return GetBoolean(_GartaNiaPortalServer)
                End Get
            End Property

            Public ReadOnly Property MoveServiceOrdered As Boolean
                Get
                    Return GetBoolean(_MoveServiceOrdered)
                End Get
            End Property

            Public ReadOnly Property MoveServiceDescription As String
                Get
                    Return GetString(_MoveServiceDescription)
                End Get
            End Property

            Public ReadOnly Property CustomerComment As String
                Get
                    Return GetString(_CustomerComment)
                End Get
            End Property

            Public ReadOnly Property Booked As Boolean
                Get
                    Return GetBoolean(_Booked)
                End Get
            End Property

            Public ReadOnly Property LicenseId As Integer
                Get
                    Return CInt(GetInteger(_LicenseId))
                End Get
            End Property

            Public ReadOnly Property UpgradeTimeSlotId As Integer
                Get
                    Return CInt(GetInteger(_UpgradeTimeSlotId))
                End Get
            End Property

            Public ReadOnly Property Stage As Integer
                Get
                    Return CInt(GetInteger(_Stage))
                End Get
            End Property

            Public ReadOnly Property UpgradeCost As Integer
                Get
                    Return CInt(GetInteger(_UpgradeCost))
                End Get
            End Property

            Public ReadOnly Property Patch As Boolean
                Get
                    Return GetBoolean(_Patch)
                End Get
            End Property

            Public ReadOnly Property FreshDeskTicket As String
                Get
                    Return GetString(_FreshDeskTicket)
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Runs CustomerUpgrade_LoadAll and hands the open reader to the caller, which is
        ''' responsible for closing it. This method keeps no reference to CN, so
        ''' CommandBehavior.CloseConnection is what lets closing the reader also close the
        ''' connection.
        ''' </summary>
        Private Function CustomerUpgradeLoadAll_DR() As SqlDataReader
            Dim CN As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim CM As New SqlCommand("CustomerUpgrade_LoadAll", CN)
            CM.CommandType = CommandType.StoredProcedure
            ' Opened before the Try: if Open itself fails, there is no open connection to close.
            CN.Open()
            Try
                Return CM.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                ' If ExecuteReader fails, no reader exists to carry the connection, so it is
                ' closed here. Throw without an argument then rethrows the original exception with
                ' its stack trace.
                CN.Close()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Loads one upgrade by id and returns Nothing when no row matches. Only the first row is
        ''' read; any further rows the procedure returns are ignored.
        ''' </summary>
        Public Overrides Function LoadById(ByVal customerUpgradeId As Integer) As GartaNia.Fundamentals.Model.LicenseManager.CustomerUpgrade
            Dim customerUpgrade As GartaNia.Fundamentals.Model.LicenseManager.CustomerUpgrade = Nothing
            Dim DR As CustomerUpgradeLoadById = Nothing
            Try
                ' Reader ownership is the same as in LoadAll: the helper executes, the wrapper
                ' maps columns, and the Finally closes.
                DR = New CustomerUpgradeLoadById(CustomerUpgradeLoadById_DR(customerUpgradeId))

                ' If rather than While, so at most one object is built.
                If DR.Read Then
                    customerUpgrade = New GartaNia.Fundamentals.Model.LicenseManager.CustomerUpgrade(DatabaseProvider)
                    FillProperties(customerUpgrade, DR)
                End If

            Finally
                If DR IsNot Nothing Then DR.Close()
            End Try
            ' This is still Nothing when no row was found, and callers must check for that.
            Return customerUpgrade
        End Function

        ''' <summary>
        ''' Same mapping as the LoadAll overload, for the LoadById wrapper type; the two must stay
        ''' in step.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.LicenseManager.CustomerUpgrade, ByVal dr As CustomerUpgradeLoadById)
            ObjectData.CustomerUpgradeId = dr.CustomerUpgradeId
            ObjectData.Application = CType(dr.Application, ApplicationType)
            ObjectData.MaconomyAccount = dr.MaconomyAccount
            ObjectData.BookedDate = dr.BookedDate
            ObjectData.BookedByName = dr.BookedByName
            ObjectData.BookedByPhone = dr.BookedByPhone
            ObjectData.BookedByEmail = dr.BookedByEmail
            ObjectData.TechContactName = dr.TechContactName
            ObjectData.TechContactPhone = dr.TechContactPhone
            ObjectData.TechContactEmail = dr.TechContactEmail
            ObjectData.UpgradeOrdered = dr.UpgradeOrdered
            ObjectData.ExtraIISSites = dr.ExtraIISSites
            ObjectData.PDFService = dr.PDFService
            ObjectData.MobileService = dr.MobileService
            ObjectData.VideoService = dr.VideoService
            ObjectData.WorkflowService = dr.WorkflowService
            ObjectData.GartaNiaPortalServer = dr.GartaNiaPortalServer
            ObjectData.MoveServiceOrdered = dr.MoveServiceOrdered
            ObjectData.MoveServiceDescription = dr.MoveServiceDescription
            ObjectData.CustomerComment = dr.CustomerComment
            ObjectData.Booked = dr.Booked
            ObjectData.LicenseId = dr.LicenseId
            ObjectData.UpgradeTimeSlotId = dr.UpgradeTimeSlotId
            ObjectData.Stage = CType(dr.Stage, CustomerUpgradeStage)
            ObjectData.UpgradeCost = dr.UpgradeCost
            ObjectData.Patch = dr.Patch
            ObjectData.FreshDeskTicket = dr.FreshDeskTicket
        End Sub

        ''' <summary>
        ''' Reader wrapper for CustomerUpgrade_LoadById with the same columns and property types as
        ''' CustomerUpgradeLoadAll. It is a separate class, so a column change in either procedure
        ''' needs edits in both.
        ''' </summary>
        Private Class CustomerUpgradeLoadById
            Inherits Provider.StoredProcedureWrapperBase

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Private _CustomerUpgradeId As Integer
            Private _Application As Integer
            Private _MaconomyAccount As Integer
            Private _BookedDate As Integer
            Private _BookedByName As Integer
            Private _BookedByPhone As Integer
            Private _BookedByEmail As Integer
            Private _TechContactName As Integer
            Private _TechContactPhone As Integer
            Private _TechContactEmail As Integer
            Private _UpgradeOrdered As Integer
            Private _ExtraIISSites As Integer
            Private _PDFService As Integer
            Private _MobileService As Integer
            Private _VideoService As Integer
            Private _WorkflowService As Integer
            Private _GartaNiaPortalServer As Integer
            Private _MoveServiceOrdered As Integer
            Private _MoveServiceDescription As Integer
            Private _CustomerComment As Integer
            Private _Booked As Integer
            Private _LicenseId As Integer
            Private _UpgradeTimeSlotId As Integer
            Private _Stage As Integer
            Private _UpgradeCost As Integer
            Private _Patch As Integer
            Private _FreshDeskTicket As Integer

            ''' <summary>
            ''' Fails with IndexOutOfRangeException if CustomerUpgrade_LoadById omits any of these
            ''' column names.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _CustomerUpgradeId = SQLDataReader.GetOrdinal("CustomerUpgradeId")
                _Application = SQLDataReader.GetOrdinal("Application")
                _MaconomyAccount = SQLDataReader.GetOrdinal("MaconomyAccount")
                _BookedDate = SQLDataReader.GetOrdinal("BookedDate")
                _BookedByName = SQLDataReader.GetOrdinal("BookedByName")
                _BookedByPhone = SQLDataReader.GetOrdinal("BookedByPhone")
                _BookedByEmail = SQLDataReader.GetOrdinal("BookedByEmail")
                _TechContactName = SQLDataReader.GetOrdinal("TechContactName")
                _TechContactPhone = SQLDataReader.GetOrdinal("TechContactPhone")
                _TechContactEmail = SQLDataReader.GetOrdinal("TechContactEmail")
                _UpgradeOrdered = SQLDataReader.GetOrdinal("UpgradeOrdered")
                _ExtraIISSites = SQLDataReader.GetOrdinal("ExtraIISSites")
                _PDFService = SQLDataReader.GetOrdinal("PDFService")
                _MobileService = SQLDataReader.GetOrdinal("MobileService")
                _VideoService = SQLDataReader.GetOrdinal("VideoService")
                _WorkflowService = SQLDataReader.GetOrdinal("WorkflowService")
                _GartaNiaPortalServer = SQLDataReader.GetOrdinal("GartaNiaPortalServer")
                _MoveServiceOrdered = SQLDataReader.GetOrdinal("MoveServiceOrdered")
                _MoveServiceDescription = SQLDataReader.GetOrdinal("MoveServiceDescription")
                _CustomerComment = SQLDataReader.GetOrdinal("CustomerComment")
                _Booked = SQLDataReader.GetOrdinal("Booked")
                _LicenseId = SQLDataReader.GetOrdinal("LicenseId")
                _UpgradeTimeSlotId = SQLDataReader.GetOrdinal("UpgradeTimeSlotId")
                _Stage = SQLDataReader.GetOrdinal("Stage")
                _UpgradeCost = SQLDataReader.GetOrdinal("UpgradeCost")
                _Patch = SQLDataReader.GetOrdinal("Patch")
                _FreshDeskTicket = SQLDataReader.GetOrdinal("FreshDeskTicket")
            End Sub

            Public ReadOnly Property CustomerUpgradeId As Integer
                Get
                    Return CInt(GetInteger(_CustomerUpgradeId))
                End Get
            End Property

            Public ReadOnly Property Application As Integer
                Get
                    Return CInt(GetInteger(_Application))
                End Get
            End Property

            Public ReadOnly Property MaconomyAccount As String
                Get
                    Return GetString(_MaconomyAccount)
                End Get
            End Property

            Public ReadOnly Property BookedDate As DateTime
                Get
                    Return GetDateTime(_BookedDate)
                End Get
            End Property

            Public ReadOnly Property BookedByName As String
                Get
                    Return GetString(_BookedByName)
                End Get
            End Property

            Public ReadOnly Property BookedByPhone As String
                Get
                    Return GetString(_BookedByPhone)
                End Get
            End Property

            Public ReadOnly Property BookedByEmail As String
                Get
                    Return GetString(_BookedByEmail)
                End Get
            End Property

            Public ReadOnly Property TechContactName As String
                Get
                    Return GetString(_TechContactName)
                End Get
            End Property

            Public ReadOnly Property TechContactPhone As String
                Get
                    Return GetString(_TechContactPhone)
                End Get
            End Property

            Public ReadOnly Property TechContactEmail As String
                Get
                    Return GetString(_TechContactEmail)
                End Get
            End Property

            Public ReadOnly Property UpgradeOrdered As Boolean
                Get
                    Return GetBoolean(_UpgradeOrdered)
                End Get
            End Property

            Public ReadOnly Property ExtraIISSites As Integer
                Get
                    Return CInt(GetInteger(_ExtraIISSites))
                End Get
            End Property

            Public ReadOnly Property PDFService As Boolean
                Get
                    Return GetBoolean(_PDFService)
                End Get
            End Property

            Public ReadOnly Property MobileService As Boolean
                Get
                    Return GetBoolean(_MobileService)
                End Get
            End Property

            Public ReadOnly Property VideoService As Boolean
                Get
                    Return GetBoolean(_VideoService)
                End Get
            End Property

            Public ReadOnly Property WorkflowService As Boolean
                Get
                    Return GetBoolean(_WorkflowService)
                End Get
            End Property

            Public ReadOnly Property GartaNiaPortalServer As Boolean
                Get
                    Return GetBoolean(_GartaNiaPortalServer)
                End Get
            End Property

            Public ReadOnly Property MoveServiceOrdered As Boolean
                Get
                    Return GetBoolean(_MoveServiceOrdered)
                End Get
            End Property

            Public ReadOnly Property MoveServiceDescription As String
                Get
                    Return GetString(_MoveServiceDescription)
                End Get
            End Property

            Public ReadOnly Property CustomerComment As String
                Get
                    Return GetString(_CustomerComment)
                End Get
            End Property

            Public ReadOnly Property Booked As Boolean
                Get
                    Return GetBoolean(_Booked)
                End Get
            End Property

            Public ReadOnly Property LicenseId As Integer
                Get
                    Return CInt(GetInteger(_LicenseId))
                End Get
            End Property

            Public ReadOnly Property UpgradeTimeSlotId As Integer
                Get
                    Return CInt(GetInteger(_UpgradeTimeSlotId))
                End Get
            End Property

            Public ReadOnly Property Stage As Integer
                Get
                    Return CInt(GetInteger(_Stage))
                End Get
            End Property

            Public ReadOnly Property UpgradeCost As Integer
                Get
                    Return CInt(GetInteger(_UpgradeCost))
                End Get
            End Property

            Public ReadOnly Property Patch As Boolean
                Get
                    Return GetBoolean(_Patch)
                End Get
            End Property

            Public ReadOnly Property FreshDeskTicket As String
                Get
                    Return GetString(_FreshDeskTicket)
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Follows the same open, execute-or-close pattern as CustomerUpgradeLoadAll_DR, with the
        ''' id as its only input. The caller owns the returned reader.
        ''' </summary>
        Private Function CustomerUpgradeLoadById_DR(ByVal customerUpgradeId As Integer) As SqlDataReader
            Dim CN As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim CM As New SqlCommand("CustomerUpgrade_LoadById", CN)
            ' An id with no matching row still returns a reader, just an empty one; LoadById turns
            ' that into Nothing.
            CM.Parameters.Add("@CustomerUpgradeId", SqlDbType.Int).Value = customerUpgradeId
            CM.CommandType = CommandType.StoredProcedure
            CN.Open()
            Try
                Return CM.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                CN.Close()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Returns one ApplicationType per row of CustomerUpgrade_LoadApplications for the given
        ''' account. Rows keep their result order, repeats are kept as returned, and no rows gives
        ''' an empty list.
        ''' </summary>
        Public Overrides Function LoadAvailableApplicationTypes(ByVal maconomyAccount As String) As GartaNiaObjectList(Of ApplicationType)
            Dim types As New GartaNiaObjectList(Of ApplicationType)
            Dim DR As CustomerUpgradeLoadApplications = Nothing
            Try
                ' The helper's reader is wrapped at once, so the Finally closes it even if a
                ' conversion fails partway through the loop.
                DR = New CustomerUpgradeLoadApplications(CustomerUpgradeLoadApplications_DR(maconomyAccount))

                While DR.Read
                    ' The wrapper property has already converted the column to ApplicationType.
                    types.Add(DR.ApplicationType)
                End While

            Finally
                If DR IsNot Nothing Then DR.Close()
            End Try
            Return types
        End Function

        ''' <summary>
        ''' Single-column wrapper for the applications result; the column must be named
        ''' ApplicationType.
        ''' </summary>
        Private Class CustomerUpgradeLoadApplications
            Inherits Provider.StoredProcedureWrapperBase

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Private _ApplicationType As Integer

            Protected Overrides Sub GetOrdinal()
                _ApplicationType = SQLDataReader.GetOrdinal("ApplicationType")
            End Sub

            Public ReadOnly Property ApplicationType As ApplicationType
                Get
                    ' CType here is an unchecked conversion: an integer that matches no member
                    ' still comes through as that number.
                    Return CType(GetInteger(_ApplicationType), ApplicationType)
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Follows the same open, execute-or-close pattern as the other _DR helpers.
        ''' </summary>
        Private Function CustomerUpgradeLoadApplications_DR(ByVal maconomyAccount As String) As SqlDataReader
            Dim CN As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
            Dim CM As SqlCommand = New SqlCommand("CustomerUpgrade_LoadApplications", CN)
            ' The account is sent as @CustomerAccount, a different name from the MaconomyAccount
            ' column used elsewhere. No size is set, so the length is taken from the value.
            CM.Parameters.Add("@CustomerAccount", SqlDbType.NVarChar).Value = maconomyAccount
            CM.CommandType = CommandType.StoredProcedure
            CN.Open()
            Try
                Return CM.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                CN.Close()
                Throw
            End Try
        End Function
    End Class
End Namespace
