' Reads and writes archiving periods in SQL Server by calling one named stored procedure per
' operation, each on a new SqlConnection built from the provider's connection string. Writes,
' status changes and validation run as non-queries. Save and ValidatePeriodNew take their answer
' from the procedure's RETURN value rather than from a result set. Reads take three steps: a
' private ..._DR function opens the connection and returns a reader that closes it, a private
' nested wrapper class resolves column positions by name and exposes typed properties, and an
' overload of FillProperties copies those properties onto a new model Period. Each database call
' opens its own connection and releases it before the public method returns, so calls share no
' connection or reader state and need no particular order.
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.Database.Archiving

    ''' <summary>
    ''' Database-backed override of the archiving Period provider; the inherited Provider property
    ''' is the only state it holds, used solely to reach the connection string.
    ''' </summary>
    Public Class Period
        Inherits GartaNia.Fundamentals.Model.Providers.Archiving.Period

        ''' <summary>
        ''' The provider is handed to the base unchanged; DatabaseProvider later casts it, so
        ''' anything other than the database Provider type makes every data call fail with an
        ''' InvalidCastException.
        ''' </summary>
        Sub New(ByVal provider As GartaNia.Fundamentals.Model.Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Narrows the inherited Provider to the database provider so its ConnectionString can be
        ''' read; the cast runs on every access and nothing is cached.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider() As Provider
            Get
                Return CType(Provider, Provider)
            End Get
        End Property

        ''' <summary>
        ''' Runs Period_SetDeleteStatusByPeriod for one period id; nothing is returned, and any SQL
        ''' error reaches the caller after the connection has been closed.
        ''' </summary>
        Public Overrides Sub SetDeleteStatusByPeriod(ByVal periodId As Integer)
            Dim DBconn As SqlConnection
            Dim DBcmd As SqlCommand

            ' A new connection object per call; the pooling settings in the connection string
            ' decide whether physical connections are reused behind it.
            DBconn = New SqlConnection(DatabaseProvider.ConnectionString)
            DBcmd = New SqlCommand("Period_SetDeleteStatusByPeriod", DBconn)
            Try
                DBcmd.Parameters.Add("@PeriodId", SqlDbType.Int).Value = periodId
                ' StoredProcedure makes the command text a procedure name and binds the parameters
                ' to the procedure by their names.
                DBcmd.CommandType = CommandType.StoredProcedure

                ' Open sits inside the Try, so a failed Open still reaches the Close in Finally,
                ' which does nothing harmful on a connection that never opened.
                DBconn.Open()
                DBcmd.ExecuteNonQuery()
            Finally
                DBconn.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Sends the persisted fields of the model period to Period_Save and returns the integer
        ''' the procedure gives back with RETURN; DocumentsDeleted and the conversion counters are
        ''' not sent.
        ''' </summary>
        Public Overrides Function Save(ByVal period As GartaNia.Fundamentals.Model.Archiving.Period) As Integer
            Dim DBconn As SqlConnection
            Dim DBcmd As SqlCommand
            ' Only assigned after a successful execution; if anything throws, the exception leaves
            ' the method and this value is never returned.
            Dim returnId As Integer

            DBconn = New SqlConnection(DatabaseProvider.ConnectionString)
            DBcmd = New SqlCommand("Period_Save", DBconn)
            Try
                ' Each value is read from the period argument; the parameter names must match
                ' those declared by Period_Save.
                With period
                    DBcmd.Parameters.Add("@PeriodId", SqlDbType.Int).Value = .PeriodId
                    ' A declared size of 255 means SqlClient sends at most 255 characters of the
                    ' description.
                    DBcmd.Parameters.Add("@Description", SqlDbType.NVarChar, 255).Value = .Description
                    DBcmd.Parameters.Add("@StartDate", SqlDbType.DateTime).Value = .StartDate
                    DBcmd.Parameters.Add("@EndDate", SqlDbType.DateTime).Value = .EndDate
                    ' The model's Status travels as its underlying integer, which the read
                    ' wrappers cast back to PeriodStatus.
                    DBcmd.Parameters.Add("@Status", SqlDbType.Int).Value = .Status
                    ' The model's ContextDocumentationLocation record and table ids travel under
                    ' the shorter ContextDoc names, the same names the wrappers' GetOrdinal reads
                    ' back.
                    DBcmd.Parameters.Add("@ContextDocRecordId", SqlDbType.Int).Value = .ContextDocumentationLocationRecordId
                    DBcmd.Parameters.Add("@ContextDocTableId", SqlDbType.Int).Value = .ContextDocumentationLocationTableId
                    ' Size -1 declares nvarchar(max), so the archive index has no length cap; the
                    ' text first goes through the string helper that removes characters XML cannot
                    ' hold.
                    DBcmd.Parameters.Add("@ArchiveIndex", SqlDbType.NVarChar, -1).Value = Gartania.StringHelperFunctions.String.RemoveIllegalXMLChars(.ArchiveIndex)
                    DBcmd.Parameters.Add("@RootId", SqlDbType.Int).Value = .RootId
                    DBcmd.Parameters.Add("@RootNodeType", SqlDbType.Int).Value = .RootNodeType
                    ' No size is given, so SqlClient takes the length from the value itself;
                    ' SQLQueries gets the same XML character filtering as ArchiveIndex.
                    DBcmd.Parameters.Add("@SQLQueries", SqlDbType.NVarChar).Value = Gartania.StringHelperFunctions.String.RemoveIllegalXMLChars(.SQLQueries)
                    ' PrevPeriods and ExternalPath are each limited to 2000 characters when sent.
                    DBcmd.Parameters.Add("@PrevPeriods", SqlDbType.NVarChar, 2000).Value = .PrevPeriods
                    DBcmd.Parameters.Add("@ExternalPath", SqlDbType.NVarChar, 2000).Value = .ExternalPath
                    ' A ReturnValue parameter receives the integer from the procedure's RETURN
                    ' statement; its name is only the key used to read it back below.
                    DBcmd.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                End With

                DBcmd.CommandType = CommandType.StoredProcedure
                DBconn.Open()
                DBcmd.ExecuteNonQuery()
                ' The return value is filled in only once execution has finished, which is why it
                ' is read after ExecuteNonQuery and before the Finally closes the connection.
                returnId = System.Convert.ToInt32(DBcmd.Parameters("@ReturnId").Value)
            Finally
                DBconn.Close()
            End Try

            Return returnId
        End Function

        ''' <summary>
        ''' Runs Period_Delete for a single id with the same open, execute and close-in-Finally
        ''' handling as SetDeleteStatusByPeriod; errors pass to the caller.
        ''' </summary>
        Public Overrides Sub Delete(ByVal periodId As Integer)
            Dim DBconn As SqlConnection
            Dim DBcmd As SqlCommand

            DBconn = New SqlConnection(DatabaseProvider.ConnectionString)
            DBcmd = New SqlCommand("Period_Delete", DBconn)
            Try
                DBcmd.Parameters.Add("@PeriodId", SqlDbType.Int).Value = periodId
                DBcmd.CommandType = CommandType.StoredProcedure

                DBconn.Open()
                DBcmd.ExecuteNonQuery()
            Finally
                DBconn.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Sends the period's start and end dates, its own id, root id and root node type to
        ''' Period_ValidatePeriod and turns the procedure's RETURN integer into the result: for
        ''' example 1 gives True and 0 gives False.
        ''' </summary>
        Public Overrides Function ValidatePeriodNew(ByVal period As GartaNia.Fundamentals.Model.Archiving.Period) As Boolean
            Dim DBconn As SqlConnection
            Dim DBcmd As SqlCommand
            Dim isValid As Boolean

            DBconn = New SqlConnection(DatabaseProvider.ConnectionString)
            DBcmd = New SqlCommand("Period_ValidatePeriod", DBconn)
            ' The parameters are built before the Try, so a Nothing period raises a
            ' NullReferenceException here before any connection is opened.
            DBcmd.Parameters.Add("@StartDate", SqlDbType.DateTime).Value = period.StartDate
            DBcmd.Parameters.Add("@EndDate", SqlDbType.DateTime).Value = period.EndDate
            DBcmd.Parameters.Add("@PeriodId", SqlDbType.Int).Value = period.PeriodId
            DBcmd.Parameters.Add("@RootId", SqlDbType.Int).Value = period.RootId
            DBcmd.Parameters.Add("@RootNodeType", SqlDbType.Int).Value = period.RootNodeType
            DBcmd.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

            DBcmd.CommandType = CommandType.StoredProcedure
            Try
                DBconn.Open()
                DBcmd.ExecuteNonQuery()
                ' Closing before the return value is read works because the value is already
                ' copied into the parameter once execution ends.
                DBconn.Close()
                ' The Object holding the integer converts to Boolean, so any nonzero return such
                ' as 1 or -1 becomes True and only 0 becomes False.
                isValid = DBcmd.Parameters("@ReturnId").Value
            Finally
                ' Dispose also closes the connection, so it is released whether Open, the
                ' execution or the Close above threw.
                DBconn.Dispose()
            End Try

            Return isValid
        End Function

        ''' <summary>
        ''' Builds a list from every row Period_LoadActive returns, one new Period per row filled
        ''' through the PeriodLoadActive overload of FillProperties; with no rows the list comes
        ''' back empty, not Nothing.
        ''' </summary>
        Public Overrides Function LoadActivePeriod() As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Archiving.Period)
            Dim period As GartaNia.Fundamentals.Model.Archiving.Period
            Dim periodList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Archiving.Period)
            ' Stays Nothing if PeriodLoadActive_DR throws, which is why the Finally checks it
            ' before closing.
            Dim dr As PeriodLoadActive

            Try
                ' The wrapper takes the reader, which was opened with CloseConnection, so closing
                ' the reader is also what frees the connection.
                dr = New PeriodLoadActive(PeriodLoadActive_DR)
                While dr.Read
                    ' Each row gets its own Period bound to the same database provider, so the
                    ' objects in the list share no row data.
                    period = New GartaNia.Fundamentals.Model.Archiving.Period(DatabaseProvider)
                    FillProperties(period, dr)
                    periodList.Add(period)
                End While
            Finally
                ' This Close is the only release of the reader and its connection, so it must run
                ' even when a row fails to map.
                If dr IsNot Nothing Then dr.Close()
            End Try

            ' By this point the reader is closed; the returned Periods keep only copied values and
            ' no link to the database.
            Return periodList
        End Function

        ''' <summary>
        ''' Copies the fourteen columns of an active-period row onto the model; Converted and the
        ''' other statistics properties are left as the new Period starts.
        ''' </summary>
        Private Sub FillProperties(ByVal period As GartaNia.Fundamentals.Model.Archiving.Period, ByVal dr As PeriodLoadActive)
            period.PeriodId = dr.PeriodId
            period.Description = dr.Description
            period.StartDate = dr.StartDate
            period.EndDate = dr.EndDate
            period.Status = dr.Status
            period.ContextDocumentationLocationRecordId = dr.ContextDocumentationLocationRecordId
            period.ContextDocumentationLocationTableId = dr.ContextDocumentationLocationTableId
            period.ArchiveIndex = dr.ArchiveIndex
            period.DocumentsDeleted = dr.DocumentsDeleted
            period.RootId = dr.RootId
            period.RootNodeType = dr.RootNodeType
            period.SQLQueries = dr.SQLQueries
            period.PrevPeriods = dr.PrevPeriods
            period.ExternalPath = dr.ExternalPath
        End Sub

        ''' <summary>
        ''' Opens a connection and hands it to the reader: with CommandBehavior.CloseConnection,
        ''' closing the reader closes the connection, so the caller must close the reader.
        ''' </summary>
        Private Function PeriodLoadActive_DR() As SqlDataReader
            Dim DBconn As SqlConnection
            Dim DBcmd As SqlCommand

            DBconn = New SqlConnection(DatabaseProvider.ConnectionString)
            DBcmd = New SqlCommand("Period_LoadActive", DBconn)
            DBcmd.CommandType = CommandType.StoredProcedure
            ' Open is outside the Try because a failed Open leaves nothing to clean up, and the
            ' exception goes straight to the caller.
            DBconn.Open()
            Try
                Return DBcmd.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                DBconn.Close()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Reads only the first row returned by Period_LoadById; when no row matches, no Period is
        ''' created and the function returns Nothing, so callers must test the result.
        ''' </summary>
        Public Overrides Function LoadById(ByVal periodId As Integer) As GartaNia.Fundamentals.Model.Archiving.Period
            Dim period As GartaNia.Fundamentals.Model.Archiving.Period
            Dim dr As PeriodLoadById

            Try
                ' The reader wrapper goes into dr only after the connection opens, so a failure
                ' here leaves dr Nothing and the Finally skips the Close.
                dr = New PeriodLoadById(PeriodLoadById_DR(periodId))
                ' If rather than While: only the first row is used, and any further rows are
                ' thrown away when the reader closes.
                If dr.Read Then
                    period = New GartaNia.Fundamentals.Model.Archiving.Period(DatabaseProvider)
                    FillProperties(period, dr)
                End If
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try
            ' Returned after the Finally, so the reader and connection are already released;
            ' period is Nothing when Read found no row.
            Return period
        End Function

        ''' <summary>
        ''' Maps the same fourteen columns as the active-period overload; the compiler picks this
        ''' one because the argument is a PeriodLoadById.
        ''' </summary>
        Private Sub FillProperties(ByVal period As GartaNia.Fundamentals.Model.Archiving.Period, ByVal dr As PeriodLoadById)
            period.PeriodId = dr.PeriodId
            period.Description = dr.Description
            period.StartDate = dr.StartDate
            period.EndDate = dr.EndDate
            period.Status = dr.Status
            period.ContextDocumentationLocationRecordId = dr.ContextDocumentationLocationRecordId
            period.ContextDocumentationLocationTableId = dr.ContextDocumentationLocationTableId
            period.ArchiveIndex = dr.ArchiveIndex
            period.DocumentsDeleted = dr.DocumentsDeleted
            period.RootId = dr.RootId
            period.RootNodeType = dr.RootNodeType
            period.SQLQueries = dr.SQLQueries
            period.PrevPeriods = dr.PrevPeriods
            period.ExternalPath = dr.ExternalPath
        End Sub

        Private Function PeriodLoadById_DR(ByVal periodId As Integer) As SqlDataReader
            Dim DBconn As SqlConnection
            Dim DBcmd As SqlCommand

            DBconn = New SqlConnection(DatabaseProvider.ConnectionString)
            DBcmd = New SqlCommand("Period_LoadById", DBconn)
            DBcmd.Parameters.Add("@periodId", SqlDbType.Int).Value = periodId
            DBcmd.CommandType = CommandType.StoredProcedure
            DBconn.Open()
            Try
                Return DBcmd.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                DBconn.Close()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Returns one Period per row of Period_LoadStatistics for the given id; these objects
        ''' carry only identity, dates and the conversion figures, while every other property stays
        ''' as the new Period starts.
        ''' </summary>
        Public Overrides Function LoadAllStatistics(ByVal periodId As Integer) As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Archiving.Period)
            Dim period As GartaNia.Fundamentals.Model.Archiving.Period
            Dim periodList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Archiving.Period)
            Dim dr As PeriodLoadStatistics

            Try
                dr = New PeriodLoadStatistics(PeriodLoadStatistics_DR(periodId))
                ' Every row returned becomes an entry, so a procedure that returns several rows
                ' for one id gives a list of that length.
                While dr.Read
                    period = New GartaNia.Fundamentals.Model.Archiving.Period(DatabaseProvider)
                    FillProperties(period, dr)
                    periodList.Add(period)
                End While
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try

            Return periodList
        End Function

        ''' <summary>
        ''' Maps the statistics row: the LastConverted column lands in the model's
        ''' LastConvertedDate, and Status, ArchiveIndex, root and path fields are not set.
        ''' </summary>
        Private Sub FillProperties(ByVal period As GartaNia.Fundamentals.Model.Archiving.Period, ByVal dr As PeriodLoadStatistics)
            period.PeriodId = dr.PeriodId
            period.Description = dr.Description
            period.StartDate = dr.StartDate
            period.EndDate = dr.EndDate
            period.Converted = dr.Converted
            period.Failed = dr.Failed
            period.Pending = dr.Pending
            period.LastConvertedDate = dr.LastConverted
        End Sub

        Private Function PeriodLoadStatistics_DR(ByVal periodId As Integer) As SqlDataReader
            Dim DBconn As SqlConnection
            Dim DBcmd As SqlCommand

            DBconn = New SqlConnection(DatabaseProvider.ConnectionString)
            DBcmd = New SqlCommand("Period_LoadStatistics", DBconn)
            DBcmd.Parameters.Add("@PeriodId", SqlDbType.Int).Value = periodId
            DBcmd.CommandType = CommandType.StoredProcedure
            DBconn.Open()
            Try
                Return DBcmd.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                DBconn.Close()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Lists every period Period_LoadAll returns, including the Converted value that the active
        ''' and by-id loads leave out.
        ''' </summary>
        Public Overrides Function LoadAll() As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Archiving.Period)
            Dim period As GartaNia.Fundamentals.Model.Archiving.Period
            Dim periodList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Archiving.Period)
            Dim dr As PeriodLoadAll

            Try
                dr = New PeriodLoadAll(PeriodLoadAll_DR)
                While dr.Read
                    period = New GartaNia.Fundamentals.Model.Archiving.Period(DatabaseProvider)
                    FillProperties(period, dr)
                    periodList.Add(period)
                End While
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try

            Return periodList
        End Function

        ''' <summary>
        ''' The widest mapping in this class: the fourteen columns shared with the active load plus
        ''' Converted.
        ''' </summary>
        Private Sub FillProperties(ByVal period As GartaNia.Fundamentals.Model.Archiving.Period, ByVal dr As PeriodLoadAll)
            period.PeriodId = dr.PeriodId
            period.Description = dr.Description
            period.StartDate = dr.StartDate
            period.EndDate = dr.EndDate
            period.Status = dr.Status
            period.ContextDocumentationLocationRecordId = dr.ContextDocumentationLocationRecordId
            period.ContextDocumentationLocationTableId = dr.ContextDocumentationLocationTableId
            period.ArchiveIndex = dr.ArchiveIndex
            period.DocumentsDeleted = dr.DocumentsDeleted
            period.RootId = dr.RootId
            period.RootNodeType = dr.RootNodeType
            period.SQLQueries = dr.SQLQueries
            period.Converted = dr.Converted
            period.PrevPeriods = dr.PrevPeriods
            period.ExternalPath = dr.ExternalPath
        End Sub

        ''' <summary>
        ''' Takes no parameters; the reader and its connection are released by the Finally in
        ''' LoadAll.
        ''' </summary>
        Private Function PeriodLoadAll_DR() As SqlDataReader
            Dim DBconn As SqlConnection
            Dim DBcmd As SqlCommand

            DBconn = New SqlConnection(DatabaseProvider.ConnectionString)
            DBcmd = New SqlCommand("Period_LoadAll", DBconn)
            DBcmd.CommandType = CommandType.StoredProcedure
            DBconn.Open()
            Try
                Return DBcmd.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                DBconn.Close()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Runs Period_SetApprovedState for one id with the same connection handling as Delete;
        ''' nothing is returned, so success shows only as the absence of an exception.
        ''' </summary>
        Public Overrides Sub SetApprovedState(ByVal periodId As Integer)
            Dim DBconn As SqlConnection
            Dim DBcmd As SqlCommand

            DBconn = New SqlConnection(DatabaseProvider.ConnectionString)
            DBcmd = New SqlCommand("Period_SetApprovedState", DBconn)
            Try
                DBcmd.Parameters.Add("@PeriodId", SqlDbType.Int).Value = periodId
                DBcmd.CommandType = CommandType.StoredProcedure

                DBconn.Open()
                DBcmd.ExecuteNonQuery()
            Finally
                DBconn.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Typed view over a Period_LoadActive reader: the integer fields hold column ordinals, not
        ''' data, and each property reads the current row at its ordinal through the base class's
        ''' typed getters.
        ''' </summary>
        Private Class PeriodLoadActive
            Inherits Provider.StoredProcedureWrapperBase
            Private _PeriodId As Integer
            Private _Description As Integer
            Private _StartDate As Integer
            Private _EndDate As Integer
            Private _Status As Integer
            Private _ContextDocumentationLocationRecordId As Integer
            Private _ContextDocumentationLocationTableId As Integer
            Private _ArchiveIndex As Integer
            Private _DocumentsDeleted As Integer
            Private _RootId As Integer
            Private _RootNodeType As Integer
            Private _SQLQueries As Integer
            Private _PrevPeriods As Integer
            Private _ExternalPath As Integer

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.new(dataReader)
            End Sub

            ''' <summary>
            ''' Looks up each column once by name so that row reads go by index;
            ''' SqlDataReader.GetOrdinal throws IndexOutOfRangeException if the procedure no longer
            ''' returns one of these names.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _PeriodId = SQLDataReader.GetOrdinal("PeriodId")
                _Description = SQLDataReader.GetOrdinal("Description")
                _StartDate = SQLDataReader.GetOrdinal("StartDate")
                _EndDate = SQLDataReader.GetOrdinal("EndDate")
                _Status = SQLDataReader.GetOrdinal("Status")
                ' The database columns are named ContextDocRecordId and ContextDocTableId, not the
                ' longer property names.
                _ContextDocumentationLocationRecordId = SQLDataReader.GetOrdinal("ContextDocRecordId")
                _ContextDocumentationLocationTableId = SQLDataReader.GetOrdinal("ContextDocTableId")
                _ArchiveIndex = SQLDataReader.GetOrdinal("ArchiveIndex")
                _DocumentsDeleted = SQLDataReader.GetOrdinal("DocumentsDeleted")
                _RootId = SQLDataReader.GetOrdinal("RootId")
                _RootNodeType = SQLDataReader.GetOrdinal("RootNodeType")
                _SQLQueries = SQLDataReader.GetOrdinal("SQLQueries")
                _PrevPeriods = SQLDataReader.GetOrdinal("PrevPeriods")
                _ExternalPath = SQLDataReader.GetOrdinal("ExternalPath")
            End Sub

            Public ReadOnly Property PeriodId() As Integer
                Get
                    Return GetInteger(_PeriodId)
                End Get
            End Property

            Public ReadOnly Property Description() As String
                Get
                    Return GetString(_Description)
                End Get
            End Property

            Public ReadOnly Property StartDate() As Date
                Get
                    Return GetDateTime(_StartDate)
                End Get
            End Property

            Public ReadOnly Property EndDate() As Date
                Get
                    Return GetDateTime(_EndDate)
                End Get
            End Property

            Public ReadOnly Property Status() As Fundamentals.Model.Archiving.PeriodStatus
                Get
                    ' The cast to PeriodStatus does not check that the integer is a defined
                    ' member, so an unknown code passes through as a bare number.
                    Return CType(GetInteger(_Status), Fundamentals.Model.Archiving.PeriodStatus)
                End Get
            End Property

            Public ReadOnly Property ContextDocumentationLocationRecordId() As Integer
                Get
                    Return GetInteger(_ContextDocumentationLocationRecordId)
                End Get
            End Property

            Public ReadOnly Property ContextDocumentationLocationTableId() As Integer
                Get
                    Return GetInteger(_ContextDocumentationLocationTableId)
                End Get
            End Property

            Public ReadOnly Property ArchiveIndex() As String
                Get
                    Return GetString(_ArchiveIndex)
                End Get
            End Property

            Public ReadOnly Property DocumentsDeleted() As Integer
                Get
                    Return GetInteger(_DocumentsDeleted)
                End Get
            End Property

            Public ReadOnly Property RootId() As Integer
                Get
                    Return GetInteger(_RootId)
                End Get
            End Property

            Public ReadOnly Property RootNodeType() As Integer
                Get
                    Return GetInteger(_RootNodeType)
                End Get
            End Property

            Public ReadOnly Property SQLQueries() As String
                Get
                    Return GetString(_SQLQueries)
                End Get
            End Property

            Public ReadOnly Property PrevPeriods() As String
                Get
                    Return GetString(_PrevPeriods)
                End Get
            End Property

            Public ReadOnly Property ExternalPath() As String
                Get
                    Return GetString(_ExternalPath)
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Same columns and getters as PeriodLoadActive; only the order of the DocumentsDeleted and
        ''' ArchiveIndex properties differs, which has no effect.
        ''' </summary>
        Private Class PeriodLoadById
            Inherits Provider.StoredProcedureWrapperBase
            Private _PeriodId As Integer
            Private _Description As Integer
            Private _StartDate As Integer
            Private _EndDate As Integer
            Private _Status As Integer
            Private _ContextDocumentationLocationRecordId As Integer
            Private _ContextDocumentationLocationTableId As Integer
            Private _ArchiveIndex As Integer
            Private _DocumentsDeleted As Integer
            Private _RootId As Integer
            Private _RootNodeType As Integer
            Private _SQLQueries As Integer
            Private _PrevPeriods As Integer
            Private _ExternalPath As Integer

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.new(dataReader)
            End Sub

            ''' <summary>
            ''' A column added to Period_LoadById needs a field, a lookup here, a property and a
            ''' line in the matching FillProperties, or it is never read.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _PeriodId = SQLDataReader.GetOrdinal("PeriodId")
                _Description = SQLDataReader.GetOrdinal("Description")
                _StartDate = SQLDataReader.GetOrdinal("StartDate")
                _EndDate = SQLDataReader.GetOrdinal("EndDate")
                _Status = SQLDataReader.GetOrdinal("Status")
                _ContextDocumentationLocationRecordId = SQLDataReader.GetOrdinal("ContextDocRecordId")
                _ContextDocumentationLocationTableId = SQLDataReader.GetOrdinal("ContextDocTableId")
                _ArchiveIndex = SQLDataReader.GetOrdinal("ArchiveIndex")
                _DocumentsDeleted = SQLDataReader.GetOrdinal("DocumentsDeleted")
                _RootId = SQLDataReader.GetOrdinal("RootId")
                _RootNodeType = SQLDataReader.GetOrdinal("RootNodeType")
                _SQLQueries = SQLDataReader.GetOrdinal("SQLQueries")
                _PrevPeriods = SQLDataReader.GetOrdinal("PrevPeriods")
                _ExternalPath = SQLDataReader.GetOrdinal("ExternalPath")
            End Sub

            Public ReadOnly Property PeriodId() As Integer
                Get
                    Return GetInteger(_PeriodId)
                End Get
            End Property

            Public ReadOnly Property Description() As String
                Get
                    Return GetString(_Description)
                End Get
            End Property

            Public ReadOnly Property StartDate() As Date
                Get
                    Return GetDateTime(_StartDate)
                End Get
            End Property

            Public ReadOnly Property EndDate() As Date
                Get
                    Return GetDateTime(_EndDate)
                End Get
            End Property

            Public ReadOnly Property Status() As Fundamentals.Model.Archiving.PeriodStatus
                Get
                    ' Same unchecked integer-to-PeriodStatus cast as in the active-period wrapper.
                    Return CType(GetInteger(_Status), Fundamentals.Model.Archiving.PeriodStatus)
                End Get
            End Property

            Public ReadOnly Property ContextDocumentationLocationRecordId() As Integer
                Get
                    Return GetInteger(_ContextDocumentationLocationRecordId)
                End Get
            End Property

            Public ReadOnly Property ContextDocumentationLocationTableId() As Integer
                Get
                    Return GetInteger(_ContextDocumentationLocationTableId)
                End Get
            End Property

            Public ReadOnly Property DocumentsDeleted() As Integer
                Get
                    Return GetInteger(_DocumentsDeleted)
                End Get
            End Property

            Public ReadOnly Property ArchiveIndex() As String
                Get
                    Return GetString(_ArchiveIndex)
                End Get
            End Property

            Public ReadOnly Property RootId() As Integer
                Get
                    Return GetInteger(_RootId)
                End Get
            End Property

            Public ReadOnly Property RootNodeType() As Integer
                Get
                    Return GetInteger(_RootNodeType)
                End Get
            End Property

            Public ReadOnly Property SQLQueries() As String
                Get
                    Return GetString(_SQLQueries)
                End Get
            End Property

            Public ReadOnly Property PrevPeriods() As String
                Get
                    Return GetString(_PrevPeriods)
                End Get
            End Property

            Public ReadOnly Property ExternalPath() As String
                Get
                    Return GetString(_ExternalPath)
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Wrapper for the narrower statistics result: period id, description and dates, the
        ''' integer columns Converted, Failed and Pending, and the LastConverted date.
        ''' </summary>
        Private Class PeriodLoadStatistics
            Inherits Provider.StoredProcedureWrapperBase
            Friend [End] As Boolean
            Private _PeriodId As Integer
            Private _Description As Integer
            Private _StartDate As Integer
            Private _EndDate As Integer
            Private _Converted As Integer
            Private _Pending As Integer
            Private _Failed As Integer
            Private _LastConvertedDate As Integer

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.new(dataReader)
            End Sub

            ''' <summary>
            ''' The lookups run in a different order from the field declarations, which does no harm
            ''' because each ordinal comes from its column name.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _PeriodId = SQLDataReader.GetOrdinal("PeriodId")
                _Description = SQLDataReader.GetOrdinal("Description")
                _StartDate = SQLDataReader.GetOrdinal("StartDate")
                _EndDate = SQLDataReader.GetOrdinal("EndDate")
                _Converted = SQLDataReader.GetOrdinal("Converted")
                _Failed = SQLDataReader.GetOrdinal("Failed")
                _Pending = SQLDataReader.GetOrdinal("Pending")
                _LastConvertedDate = SQLDataReader.GetOrdinal("LastConverted")
            End Sub

            Public ReadOnly Property PeriodId() As Integer
                Get
                    Return GetInteger(_PeriodId)
                End Get
            End Property

            Public ReadOnly Property Description() As String
                Get
                    Return GetString(_Description)
                End Get
            End Property

            Public ReadOnly Property StartDate() As Date
                Get
                    Return GetDateTime(_StartDate)
                End Get
            End Property

            Public ReadOnly Property EndDate() As Date
                Get
                    Return GetDateTime(_EndDate)
                End Get
            End Property

            Public ReadOnly Property Converted() As Integer
                Get
                    Return GetInteger(_Converted)
                End Get
            End Property

            Public ReadOnly Property Failed() As Integer
                Get
                    Return GetInteger(_Failed)
                End Get
            End Property

            Public ReadOnly Property Pending() As Integer
                Get
                    Return GetInteger(_Pending)
                End Get
            End Property

            ''' <summary>
            ''' The LastConverted property, the _LastConvertedDate field and the model's
            ''' LastConvertedDate all refer to the LastConverted column.
            ''' </summary>
            Public ReadOnly Property LastConverted() As Date
                Get
                    Return GetDateTime(_LastConvertedDate)
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Wrapper for Period_LoadAll rows: the active-period columns plus Converted, all found by
        ''' name so the column order in the result set does not matter.
        ''' </summary>
        Private Class PeriodLoadAll
            Inherits Provider.StoredProcedureWrapperBase
            Private _PeriodId As Integer
            Private _Description As Integer
            Private _StartDate As Integer
            Private _EndDate As Integer
            Private _Status As Integer
            Private _ContextDocumentationLocationRecordId As Integer
            Private _ContextDocumentationLocationTableId As Integer
            Private _ArchiveIndex As Integer
            Private _DocumentsDeleted As Integer
            Private _RootId As Integer
            Private _RootNodeType As Integer
            Private _SQLQueries As Integer
            Private _Converted As Integer
            Private _PrevPeriods As Integer
            Private _ExternalPath As Integer

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.new(dataReader)
            End Sub

            Protected Overrides Sub GetOrdinal()
                _PeriodId = SQLDataReader.GetOrdinal("PeriodId")
                _Description = SQLDataReader.GetOrdinal("Description")
                _StartDate = SQLDataReader.GetOrdinal("StartDate")
                _EndDate = SQLDataReader.GetOrdinal("EndDate")
                _Status = SQLDataReader.GetOrdinal("Status")
                _ContextDocumentationLocationRecordId = SQLDataReader.GetOrdinal("ContextDocRecordId")
                _ContextDocumentationLocationTableId = SQLDataReader.GetOrdinal("ContextDocTableId")
                _ArchiveIndex = SQLDataReader.GetOrdinal("ArchiveIndex")
                _DocumentsDeleted = SQLDataReader.GetOrdinal("DocumentsDeleted")
                _RootId = SQLDataReader.GetOrdinal("RootId")
                _RootNodeType = SQLDataReader.GetOrdinal("RootNodeType")
                _SQLQueries = SQLDataReader.GetOrdinal("SQLQueries")
                ' Converted is looked up here too, so Period_LoadAll must return it or GetOrdinal
                ' throws.
                _Converted = SQLDataReader.GetOrdinal("Converted")
                _PrevPeriods = SQLDataReader.GetOrdinal("PrevPeriods")
                _ExternalPath = SQLDataReader.GetOrdinal("ExternalPath")
            End Sub

            Public ReadOnly Property PeriodId() As Integer
                Get
                    Return GetInteger(_PeriodId)
                End Get
            End Property

            Public ReadOnly Property Description() As String
                Get
                    Return GetString(_Description)
                End Get
            End Property

            Public ReadOnly Property StartDate() As Date
                Get
                    Return GetDateTime(_StartDate)
                End Get
            End Property

            Public ReadOnly Property EndDate() As Date
                Get
                    Return GetDateTime(_EndDate)
                End Get
            End Property

            Public ReadOnly Property Status() As Fundamentals.Model.Archiving.PeriodStatus
                Get
                    ' Same unchecked integer-to-PeriodStatus cast as the other wrappers.
                    Return CType(GetInteger(_Status), Fundamentals.Model.Archiving.PeriodStatus)
                End Get
            End Property

            Public ReadOnly Property ContextDocumentationLocationRecordId() As Integer
                Get
                    Return GetInteger(_ContextDocumentationLocationRecordId)
                End Get
            End Property

            Public ReadOnly Property ContextDocumentationLocationTableId() As Integer
                Get
                    Return GetInteger(_ContextDocumentationLocationTableId)
                End Get
            End Property

            Public ReadOnly Property ArchiveIndex() As String
                Get
                    Return GetString(_ArchiveIndex)
                End Get
            End Property

            Public ReadOnly Property DocumentsDeleted() As Integer
                Get
                    Return GetInteger(_DocumentsDeleted)
                End Get
            End Property

            Public ReadOnly Property RootId() As Integer
                Get
                    Return GetInteger(_RootId)
                End Get
            End Property

            Public ReadOnly Property RootNodeType() As Integer
                Get
                    Return GetInteger(_RootNodeType)
                End Get
            End Property

            Public ReadOnly Property SQLQueries() As String
                Get
                    Return GetString(_SQLQueries)
                End Get
            End Property

            Public ReadOnly Property Converted() As Integer
                Get
                    Return GetInteger(_Converted)
                End Get
            End Property

            Public ReadOnly Property PrevPeriods() As String
                Get
                    Return GetString(_PrevPeriods)
                End Get
            End Property

            Public ReadOnly Property ExternalPath() As String
                Get
                    Return GetString(_ExternalPath)
                End Get
            End Property

        End Class

    End Class

End Namespace
