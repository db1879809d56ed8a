' Reads and writes report records in SQL Server through stored procedures, overriding the
' provider-neutral report operations of its base class. Most public methods create a SqlCommand on
' a new connection built from the provider's connection string. The loaders hand the returned
' SqlDataReader to a nested wrapper class that maps column names to ordinals, and a FillProperties
' overload then copies the current row into a Reporting.Report built with the same provider. A
' report definition travels either as text in Report or as bytes in ReportByteArray. LoadById,
' Save and the definition loaders work together so that an object usually carries only one of the
' two. Each loader closes its wrapper in a Finally block, and through
' CommandBehavior.CloseConnection that also closes the connection.
Imports GartaNia.Fundamentals.Enums
Imports GartaNiaDB
Imports GartaNia.Fundamentals.Functions
Imports System.ComponentModel
Imports Microsoft.Data.SqlClient

Namespace Model.Providers.Database

#Region "Report"

    ''' <summary>
    ''' Database implementation of the report provider. The class keeps no fields of its own. Every
    ''' call reads ConnectionString, and where needed UserId, through DatabaseProvider, so all state
    ''' comes from the provider given to the constructor.
    ''' </summary>
    Public Class Report : Inherits Providers.Report
        ''' <summary>
        ''' Callers must pass a Database.Provider. Every method here reads its connection string
        ''' through DatabaseProvider, and every loaded Report is constructed with that same
        ''' provider.
        ''' </summary>
        Public Sub New(provider As Database.Provider)
            MyBase.New(provider)
        End Sub
        ''' <summary>
        ''' Every database call gets its connection string here. Each Report built by the loaders
        ''' receives this provider, so objects loaded through this class point back to the provider
        ''' that loaded them.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider() As Database.Provider
            Get
                ' CType throws InvalidCastException if Provider is not a Database.Provider.
                Return CType(Provider, Database.Provider)
            End Get
        End Property


        ''' <summary>
        ''' Returns the procedure's return code as a Boolean. The report id is passed together with
        ''' the name.
        ''' </summary>
        Public Overrides Function CheckName(reportId As Integer, name As String) As Boolean
            ' Each call creates its own connection. Nothing is held in a field, so separate calls
            ' never share a connection object.
            Dim sqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim sqlCommand As New SqlCommand("Report_CheckName", sqlConnection)

            sqlCommand.Parameters.Add("@ReportId", SqlDbType.Int).Value = reportId
            ' Names longer than 255 characters are cut to 255 before the check, so two names that
            ' differ only after that point are compared as equal.
            sqlCommand.Parameters.Add("@Name", SqlDbType.NVarChar, 255).Value = name
            ' With ReturnValue direction the name is only the key used to read the result back. It
            ' is not matched to a parameter of the procedure.
            sqlCommand.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

            ' CommandType must be set before execution. Otherwise the procedure name would be sent
            ' as a plain SQL batch, and the ReturnValue parameter would not receive the
            ' procedure's RETURN code.
            sqlCommand.CommandType = CommandType.StoredProcedure
            Try
                sqlConnection.Open()
                ' The row count that ExecuteNonQuery returns is discarded. Only the return
                ' parameter carries the answer.
                sqlCommand.ExecuteNonQuery()
            Finally
                ' Close runs even when Open or the procedure throws, so a failed check does not
                ' leave this connection open. The exception still reaches the caller, and the
                ' result line below is not reached.
                sqlConnection.Close()
            End Try

            ' A ReturnValue parameter is filled once ExecuteNonQuery completes, so reading it
            ' after Close still works. CBool turns any nonzero return code, such as 1 or -1, into
            ' True, and 0 into False.
            CheckName = CBool(sqlCommand.Parameters("@ReturnId").Value)
            ' Dispose is reached only on the success path. When an exception occurs, the Close in
            ' the Finally is the only cleanup.
            sqlConnection.Dispose()

            Return CheckName
        End Function
        ''' <summary>
        ''' Returns every row that Report_LoadByType yields for the type and table, with VersionIds,
        ''' CustomerIds and CustomerNames left unset. When no row comes back, the result is an empty
        ''' list, not Nothing. checkPermissions and the current user id are passed through, and any
        ''' filtering they cause happens in the procedure.
        ''' </summary>
        Public Overrides Function LoadByType(typeId As Integer, tableId As Enums.TableId, checkPermissions As Boolean) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.LicenseManager.Reporting.Report)
            ' The list is created before the Try, so the method has a list to return even when the
            ' reader yields no rows.
            Dim returnList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.LicenseManager.Reporting.Report)
            ' Starting at Nothing lets the Finally tell whether the wrapper was ever built. If
            ' opening the connection or running the procedure throws, dr stays Nothing and Close
            ' is skipped.
            Dim dr As Report.ReportLoadByType = Nothing
            ' The Finally closes the reader, and through CloseConnection its connection, even if
            ' FillProperties throws partway through the loop.
            Try
                ' ReportLoadByType_DR opens the connection and returns a reader that owns it. The
                ' wrapper is then built around that reader.
                dr = New Report.ReportLoadByType(ReportLoadByType_DR(typeId, tableId, checkPermissions))
                ' Each Read moves to the next row, and the wrapper's properties read whichever row
                ' is current. FillProperties must therefore finish before the next Read.
                While dr.Read
                    ' A new Report is created for each row. Reusing one object would make every
                    ' entry in the list the same instance, holding the last row.
                    Dim report As New GartaNia.Fundamentals.Model.LicenseManager.Reporting.Report(DatabaseProvider)
                    ' The FillProperties overload is chosen at compile time from the declared type
                    ' of dr. Changing that type changes which fields get filled.
                    FillProperties(report, dr)
                    returnList.Add(report)
                End While
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try

            LoadByType = returnList
        End Function
        ''' <summary>
        ''' Returns metadata-only reports for one table: LoadAll's results, filtered and with the
        ''' definition text blanked. Example: with three stored reports whose TableId values are 1,
        ''' 2 and 1, a call with tableId 1 returns the first and third, each with Report set to an
        ''' empty string.
        ''' </summary>
        Public Overrides Function LoadDefinitionsByTableId(tableId As Enums.TableId) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.LicenseManager.Reporting.Report)
            ' The filter runs in memory after LoadAll has read every report, including the full
            ' definition text.
            Dim objectList = New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.LicenseManager.Reporting.Report)(From x In LoadAll() Where x.TableId = tableId)
            For Each report In objectList
                ' Clearing the text leaves only metadata. Save reloads the stored definition when
                ' Report is empty and ReportByteArray is Nothing, so an object from here can be
                ' saved without losing its definition.
                report.Report = String.Empty
            Next

            LoadDefinitionsByTableId = objectList
        End Function
        ''' <summary>
        ''' Reads every report row from Report_LoadAll. No user id and no permission flag are sent.
        ''' This is the loader LoadDefinitionsByTableId builds on, and the only one that fills
        ''' CustomerNames. An empty table gives an empty list.
        ''' </summary>
        Public Overrides Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.LicenseManager.Reporting.Report)
            Dim returnList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.LicenseManager.Reporting.Report)
            Dim dr As Report.ReportLoadAll = Nothing
            Try
                ' ReportLoadAll_DR is called here without parentheses. VB invokes the function and
                ' passes the reader it returns, not a delegate.
                dr = New Report.ReportLoadAll(ReportLoadAll_DR)
                ' Same row loop as LoadByType. Each row becomes its own Report, filled through the
                ' ReportLoadAll overload of FillProperties.
                While dr.Read
                    Dim report As New GartaNia.Fundamentals.Model.LicenseManager.Reporting.Report(DatabaseProvider)
                    FillProperties(report, dr)
                    returnList.Add(report)
                End While
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try

            LoadAll = returnList
        End Function
        ''' <summary>
        ''' This overload sets the most fields of the four and is the only one that fills
        ''' CustomerNames. ReportByteArray is never set here.
        ''' </summary>
        Private Sub FillProperties(ObjectData As GartaNia.Fundamentals.Model.LicenseManager.Reporting.Report, dr As ReportLoadAll)

            ' ReportId and ServerReportId are copied separately. When the result set has no
            ' ServerReportId column, the wrapper reads ReportId for both, so the two hold the same
            ' number.
            ObjectData.ReportId = dr.ReportId
            ObjectData.ServerReportId = dr.ServerReportId
            ' The row's Name column goes into ReportName. The column names and the property names
            ' differ here.
            ObjectData.ReportName = dr.Name
            ObjectData.Description = dr.Description
            ' CType to the enum does no range check. A TableId with no matching member is kept as
            ' its raw number.
            ObjectData.TableId = CType(dr.TableId, Enums.TableId)
            ObjectData.Generic = dr.Generic
            ObjectData.Active = dr.Active
            ObjectData.ObjectDependent = dr.ObjectDependent
            ObjectData.Created = dr.Created
            ObjectData.LastEdited = dr.LastEdited
            ' The definition text is copied as it is. Unlike the LoadById overload, nothing here
            ' chooses between text and bytes.
            ObjectData.Report = dr.Report
            ' VersionIds and CustomerIds are kept as the raw strings from the row. Save writes
            ' them back in the same form to @VersionIds and @CustomerIds.
            ObjectData.VersionIds = dr.VersionIds
            ObjectData.CustomerIds = dr.CustomerIds
            ObjectData.CustomerNames = dr.CustomerNames

            ObjectData.GenerateAtStartup = dr.GenerateAtStartup
            ' This is the text that Save writes through PackParameterDefaultValues, unpacked back
            ' into values.
            ObjectData.ParameterDefaultValues = GartaNia.Fundamentals.Model.LicenseManager.Reporting.Report.UnPackParameterDefaultValues(dr.ParameterDefaultValues)
            ' ShowMode arrives already cast to ReportShowMode by the wrapper.
            ObjectData.ShowMode = dr.ShowMode

        End Sub
        ''' <summary>
        ''' Opens a connection and returns an open reader over Report_LoadAll. The caller must close
        ''' the returned reader, because that is what releases the connection.
        ''' </summary>
        Private Function ReportLoadAll_DR() As SqlDataReader
            Dim sqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim sqlCommand As New SqlCommand("Report_LoadAll", sqlConnection)

            sqlCommand.CommandType = CommandType.StoredProcedure
            sqlConnection.Open()
            ' CommandBehavior.CloseConnection ties the connection to the reader. The dr.Close in
            ' the caller's Finally is what closes this connection. The same holds for every _DR
            ' function in this class.
            ReportLoadAll_DR = sqlCommand.ExecuteReader(CommandBehavior.CloseConnection)
        End Function
        ''' <summary>
        ''' Unlike the LoadAll overload, this one does not set VersionIds, CustomerIds or
        ''' CustomerNames. They keep whatever the new Report holds.
        ''' </summary>
        Private Sub FillProperties(ObjectData As GartaNia.Fundamentals.Model.LicenseManager.Reporting.Report, dr As ReportLoadByType)

            ObjectData.ReportId = dr.ReportId
            ObjectData.ServerReportId = dr.ServerReportId
            ObjectData.ReportName = dr.Name
            ObjectData.Description = dr.Description
            ObjectData.TableId = CType(dr.TableId, Enums.TableId)
            ObjectData.Generic = dr.Generic
            ObjectData.Active = dr.Active
            ObjectData.ObjectDependent = dr.ObjectDependent
            ObjectData.Created = dr.Created
            ObjectData.LastEdited = dr.LastEdited
            ' The text definition is copied. This wrapper does not read ReportByteArray, so that
            ' property keeps whatever the new object holds.
            ObjectData.Report = dr.Report

            ObjectData.GenerateAtStartup = dr.GenerateAtStartup
            ' The stored XML text is unpacked the same way as in the other full-row overloads.
            ObjectData.ParameterDefaultValues = GartaNia.Fundamentals.Model.LicenseManager.Reporting.Report.UnPackParameterDefaultValues(dr.ParameterDefaultValues)
            ObjectData.ShowMode = dr.ShowMode

        End Sub
        ''' <summary>
        ''' Sends four parameters: the type, the table, the permission flag and the provider's user
        ''' id. It returns a reader that owns its connection.
        ''' </summary>
        Private Function ReportLoadByType_DR(typeId As Integer, tableId As Enums.TableId, checkPermissions As Boolean) As SqlDataReader
            Dim sqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim sqlCommand As New SqlCommand("Report_LoadByType", sqlConnection)

            sqlCommand.Parameters.Add("@TypeId", SqlDbType.Int).Value = typeId
            ' tableId is an enum. The parameter is typed Int, so the procedure receives the enum's
            ' numeric value.
            sqlCommand.Parameters.Add("@TableId", SqlDbType.Int).Value = tableId
            ' The Bit parameter receives 1 for True and 0 for False.
            sqlCommand.Parameters.Add("@CheckPermissions", SqlDbType.Bit).Value = checkPermissions
            ' The provider's current user id is sent on every call, whether or not
            ' checkPermissions is set.
            sqlCommand.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId

            sqlCommand.CommandType = CommandType.StoredProcedure
            sqlConnection.Open()
            ReportLoadByType_DR = sqlCommand.ExecuteReader(CommandBehavior.CloseConnection)
        End Function


        ''' <summary>
        ''' Returns one fully populated report, including a stored byte-array definition when the
        ''' row has one, or Nothing when the id matches no row. Save calls this to recover the
        ''' definition for an object that holds only metadata.
        ''' </summary>
        Public Overrides Function LoadById(reportId As Integer) As GartaNia.Fundamentals.Model.LicenseManager.Reporting.Report

            Dim Report As GartaNia.Fundamentals.Model.LicenseManager.Reporting.Report = Nothing

            Dim dr As Report.ReportLoadById = Nothing
            Try
                dr = New Report.ReportLoadById(ReportLoadById_DR(reportId))
                ' If no row matches, Nothing is returned. Only the first row is used.
                If dr.Read Then
                    ' The object is created only after a row is found, so a missing id never
                    ' yields an empty Report.
                    Report = New GartaNia.Fundamentals.Model.LicenseManager.Reporting.Report(DatabaseProvider)
                    FillProperties(Report, dr)
                End If
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try

            LoadById = Report

        End Function
        ''' <summary>
        ''' This is the only overload that fills ReportByteArray. CustomerNames is not set.
        ''' </summary>
        Private Sub FillProperties(ObjectData As GartaNia.Fundamentals.Model.LicenseManager.Reporting.Report, dr As ReportLoadById)

            With ObjectData
                .ReportId = dr.ReportId
                .ServerReportId = dr.ServerReportId
                .ReportName = dr.Name
                .Description = dr.Description
                .TableId = CType(dr.TableId, Enums.TableId)
                .Generic = dr.Generic
                .Active = dr.Active
                .ObjectDependent = dr.ObjectDependent
                .Created = dr.Created
                .LastEdited = dr.LastEdited
                .Report = dr.Report
                ' VersionIds and CustomerIds are set here, as in the LoadAll overload. A report
                ' from LoadById therefore carries them into Save's @VersionIds and @CustomerIds
                ' parameters.
                .VersionIds = dr.VersionIds
                .CustomerIds = dr.CustomerIds

                .GenerateAtStartup = dr.GenerateAtStartup
                .ParameterDefaultValues = GartaNia.Fundamentals.Model.LicenseManager.Reporting.Report.UnPackParameterDefaultValues(dr.ParameterDefaultValues)
                .ShowMode = dr.ShowMode

                ' ReportByteArray has to be assigned before the check below, because
                ' ReportWasNotSavedAsByteAray is given the whole object. After this block only one
                ' form is kept. Either the byte array stays and Report is cleared to an empty
                ' string, or the Report text stays and ReportByteArray is set to Nothing.
                .ReportByteArray = dr.ReportByteArray
                If GartaNia.Fundamentals.Model.LicenseManager.Reporting.Report.ReportWasNotSavedAsByteAray(ObjectData) Then
                    .ReportByteArray = Nothing
                Else
                    .Report = String.Empty
                End If
            End With

        End Sub
        ''' <summary>
        ''' Same pattern as the other _DR functions, with the report id as the only parameter. The
        ''' caller's wrapper requires the result set to include a ReportByteArray column.
        ''' </summary>
        Private Function ReportLoadById_DR(reportId As Integer) As SqlDataReader
            Dim sqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim sqlCommand As New SqlCommand("Report_LoadById", sqlConnection)

            sqlCommand.Parameters.Add("@ReportId", SqlDbType.Int).Value = reportId

            sqlCommand.CommandType = CommandType.StoredProcedure
            sqlConnection.Open()
            ReportLoadById_DR = sqlCommand.ExecuteReader(CommandBehavior.CloseConnection)
        End Function


        ''' <summary>
        ''' Writes the report through Report_Save and returns the procedure's return value. It
        ''' returns 0 when no definition is available in either form.
        ''' </summary>
        Public Overrides Function Save(report As GartaNia.Fundamentals.Model.LicenseManager.Reporting.Report) As Integer
            ' As elsewhere, each call creates its own connection. It is opened only after every
            ' parameter is added and every early check has passed.
            Dim sqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim sqlCommand As New SqlCommand("Report_Save", sqlConnection)

            ' The early exits return 0 without opening the connection. The Finally still calls
            ' Close, which does nothing on a connection that was never opened.
            Try
                'Check if editing report but report holds only meta information, in that case load report definition
                If String.IsNullOrEmpty(report.Report) And report.ReportByteArray Is Nothing Then
                    ' An object that holds only metadata, such as one from
                    ' LoadDefinitionsByTableId, gets its definition back from the stored row.
                    ' LoadById keeps only one of the two forms, so at most one of the two copies
                    ' below takes effect.
                    Dim dbReport As GartaNia.Fundamentals.Model.LicenseManager.Reporting.Report = LoadById(report.ReportId)
                    ' If no row is stored for this ReportId, there is no definition to merge.
                    ' Nothing is written and 0 is returned.
                    If dbReport Is Nothing Then Return 0

                    'ak je aj byte array aj source reportu prazdny, return 0
                    If ((dbReport.ReportByteArray Is Nothing) And (String.IsNullOrEmpty(dbReport.Report))) Then Return 0

                    ' Stored text is copied only when the row has some, so an empty stored Report
                    ' never overwrites the object. Example: an object from
                    ' LoadDefinitionsByTableId has Report empty and ReportByteArray Nothing. If
                    ' its row was stored as text, dbReport holds that text and a Nothing byte
                    ' array. This line copies the text and the next leaves the byte array at
                    ' Nothing. The check below passes, and @Report carries the text while
                    ' @ReportByteArray is sent as NULL.
                    If Not String.IsNullOrEmpty(dbReport.Report) Then report.Report = dbReport.Report
                    ' The stored byte array is copied only when present. On this path the object's
                    ' ReportByteArray was Nothing to begin with, so it stays Nothing when the row
                    ' has none.
                    If dbReport.ReportByteArray IsNot Nothing Then report.ReportByteArray = dbReport.ReportByteArray
                End If

                ' A definition is required in at least one form. An object with empty Report text
                ' and no byte array is never written.
                If String.IsNullOrEmpty(report.Report) And report.ReportByteArray Is Nothing Then Return 0

                ' On the metadata-only path the merge above has already written the stored
                ' definition into the caller's object, so the caller still sees it after Save
                ' returns.
                With report
                    ' The same procedure receives every report, whatever its ReportId. This code
                    ' has no separate insert path.
                    sqlCommand.Parameters.Add("@ReportId", SqlDbType.Int).Value = .ReportId
                    sqlCommand.Parameters.Add("@ServerReportId", SqlDbType.Int).Value = .ServerReportId
                    ' Same limits as the declarations: Name is cut to 255 characters and
                    ' Description to 1000.
                    sqlCommand.Parameters.Add("@Name", SqlDbType.NVarChar, 255).Value = .ReportName
                    sqlCommand.Parameters.Add("@Description", SqlDbType.NVarChar, 1000).Value = .Description
                    sqlCommand.Parameters.Add("@TableId", SqlDbType.Int).Value = .TableId
                    sqlCommand.Parameters.Add("@Generic", SqlDbType.Bit).Value = .Generic
                    sqlCommand.Parameters.Add("@Active", SqlDbType.Bit).Value = .Active
                    sqlCommand.Parameters.Add("@GenerateAtStartup", SqlDbType.Bit).Value = .GenerateAtStartup
                    sqlCommand.Parameters.Add("@ObjectDependent", SqlDbType.Bit).Value = .ObjectDependent
                    sqlCommand.Parameters.Add("@Created", SqlDbType.DateTime).Value = GartaNia.Fundamentals.Functions.DateTime.GetSqlDateOrDBNull(.Created)
                    ' The object's LastEdited is never sent. This parameter is always NULL.
                    sqlCommand.Parameters.Add("@LastEdited", SqlDbType.DateTime).Value = DBNull.Value
                    ' Only Nothing becomes NULL. An empty string is sent as an empty NVARCHAR
                    ' value.
                    If .Report IsNot Nothing Then
                        ' No size is given for this NVarChar parameter, so SqlClient derives it
                        ' from the length of the string.
                        sqlCommand.Parameters.Add("@Report", SqlDbType.NVarChar).Value = .Report
                    Else
                        sqlCommand.Parameters.Add("@Report", SqlDbType.NVarChar).Value = DBNull.Value
                    End If
                    If .ReportByteArray IsNot Nothing Then
                        ' The VarBinary parameter has no declared size either. Its length comes
                        ' from the array.
                        sqlCommand.Parameters.Add("@ReportByteArray", SqlDbType.VarBinary).Value = .ReportByteArray
                    Else
                        sqlCommand.Parameters.Add("@ReportByteArray", SqlDbType.VarBinary).Value = DBNull.Value
                    End If
                    ' VersionIds and CustomerIds are sent in the same raw string form that the
                    ' LoadAll and LoadById overloads read from the row.
                    sqlCommand.Parameters.Add("@VersionIds", SqlDbType.NVarChar).Value = .VersionIds
                    sqlCommand.Parameters.Add("@CustomerIds", SqlDbType.NVarChar).Value = .CustomerIds

                    ' Sent as XML. The FillProperties overloads read it back with
                    ' UnPackParameterDefaultValues.
                    sqlCommand.Parameters.Add("@ParameterDefaultValues", SqlDbType.Xml).Value = .PackParameterDefaultValues()
                    ' ShowMode is an enum, so the Int parameter receives its numeric value.
                    sqlCommand.Parameters.Add("@ShowMode", SqlDbType.Int).Value = .ShowMode
                End With

                ' A ReturnValue parameter is not passed as an argument, so adding it last does not
                ' shift the procedure's arguments.
                sqlCommand.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

                sqlCommand.CommandType = CommandType.StoredProcedure
                sqlConnection.Open()
                sqlCommand.ExecuteNonQuery()

                ' The procedure's RETURN value is passed back unchanged. The early exits above
                ' also return 0, so a 0 on its own does not show whether the procedure ran.
                Save = CInt(sqlCommand.Parameters("@ReturnId").Value)

            Finally
                sqlConnection.Close()
            End Try


        End Function
        ''' <summary>
        ''' Nothing here reports whether a row matched the id.
        ''' </summary>
        Public Overrides Sub Delete(reportId As Integer)
            ' Runs Report_Delete for the id on its own connection. An exception from Open or the
            ' procedure reaches the caller after the Finally closes the connection.
            Dim sqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim sqlCommand As New SqlCommand("Report_Delete", sqlConnection)

            sqlCommand.Parameters.Add("@ReportId", SqlDbType.Int).Value = reportId

            sqlCommand.CommandType = CommandType.StoredProcedure
            ' Same open, execute and close shape as CheckName. The row count from ExecuteNonQuery
            ' is discarded.
            Try
                sqlConnection.Open()
                sqlCommand.ExecuteNonQuery()
            Finally
                sqlConnection.Close()
            End Try

        End Sub

        ''' <summary>
        ''' Returns only the definition text for a report, looked up by installation and version. It
        ''' goes through the text-only wrapper, so any ReportByteArray column in the result is not
        ''' read.
        ''' </summary>
        Public Overrides Function LoadReportDefinition(reportId As Integer, installationId As Integer, version As String) As String

            Dim report As String = String.Empty
            Dim dr As Report.ReportLoadReportDefinition = Nothing

            Try
                dr = New Report.ReportLoadReportDefinition(ReportLoadReportDefinition_DR(reportId, installationId, version))
                ' If no row matches, String.Empty is returned, not Nothing. Only the first row is
                ' read.
                If dr.Read Then
                    report = dr.Report
                End If
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try

            LoadReportDefinition = report

        End Function
        ''' <summary>
        ''' The installation id and version are the lookup key alongside the report id. The reader
        ''' it returns owns the connection.
        ''' </summary>
        Private Function ReportLoadReportDefinition_DR(reportId As Integer, installationId As Integer, version As String) As SqlDataReader
            Dim sqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
            ' This overload calls Report_LoadReportDefinitionByInstallationId and reads only
            ' Report. LoadReportDefinitionByInstallationId calls the _2 procedure, which also
            ' returns ReportByteArray.
            Dim sqlCommand As New SqlCommand("Report_LoadReportDefinitionByInstallationId", sqlConnection)

            With sqlCommand.Parameters
                .Add("@ReportId", SqlDbType.Int).Value = reportId
                .Add("@InstallationId", SqlDbType.Int).Value = installationId
                ' SqlClient cuts an input string that is longer than the declared size. A
                ' 13-character version reaches the procedure as its first 12 characters.
                .Add("@Version", SqlDbType.NVarChar, 12).Value = version
            End With

            sqlCommand.CommandType = CommandType.StoredProcedure
            sqlConnection.Open()
            ReportLoadReportDefinition_DR = sqlCommand.ExecuteReader(CommandBehavior.CloseConnection)
        End Function


        ''' <summary>
        ''' Customer-based counterpart of the overload above. It uses the same text-only wrapper and
        ''' returns String.Empty when no row matches, but identifies the caller by customer name and
        ''' a byte hash instead of an installation id.
        ''' </summary>
        Public Overrides Function LoadReportDefinition(reportId As Integer, customerName As String, encryptedDatabaseNameHash As Byte(), version As String) As String

            Dim report As String = String.Empty
            Dim dr As Report.ReportLoadReportDefinition = Nothing

            Try
                dr = New Report.ReportLoadReportDefinition(ReportLoadReportDefinition_DR(reportId, customerName, encryptedDatabaseNameHash, version))
                ' Only the first row is read. Any further rows are dropped when the Finally closes
                ' the reader.
                If dr.Read Then
                    report = dr.Report
                End If
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try

            LoadReportDefinition = report

        End Function


        ''' <summary>
        ''' The hash is passed on as raw bytes. This code does no hashing or encryption of its own.
        ''' </summary>
        Private Function ReportLoadReportDefinition_DR(reportId As Integer, customerName As String, encryptedDatabaseNameHash As Byte(), version As String) As SqlDataReader
            Dim sqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim sqlCommand As New SqlCommand("Report_LoadReportDefinition", sqlConnection)

            With sqlCommand.Parameters
                .Add("@ReportId", SqlDbType.Int).Value = reportId
                ' Customer names over 200 characters and hashes over 50 bytes are cut to those
                ' sizes before the lookup.
                .Add("@CustomerName", SqlDbType.NVarChar, 200).Value = customerName
                .Add("@DatabaseNameHash", SqlDbType.VarBinary, 50).Value = encryptedDatabaseNameHash
                .Add("@Version", SqlDbType.NVarChar, 12).Value = version
            End With

            sqlCommand.CommandType = CommandType.StoredProcedure
            sqlConnection.Open()
            ReportLoadReportDefinition_DR = sqlCommand.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Returns header-only reports for an installation and version: ids, name, description,
        ''' table, flags and dates, with no definition. An empty result set gives an empty list.
        ''' </summary>
        Public Overrides Function LoadReportHeaders(installationId As Integer, version As String) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.LicenseManager.Reporting.Report)
            Dim returnList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.LicenseManager.Reporting.Report)
            Dim dr As Report.ReportLoadReportHeaders = Nothing
            Try
                dr = New Report.ReportLoadReportHeaders(ReportLoadReportHeaders_DR(installationId, version))
                While dr.Read
                    Dim report As New GartaNia.Fundamentals.Model.LicenseManager.Reporting.Report(DatabaseProvider)
                    ' dr is declared as ReportLoadReportHeaders, so the header overload runs and
                    ' only the ten metadata fields are set.
                    FillProperties(report, dr)
                    returnList.Add(report)
                End While
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try

            LoadReportHeaders = returnList
        End Function
        ''' <summary>
        ''' Uses the ByInstallationId headers procedure. The customer overload below calls
        ''' Report_LoadReportHeaders instead.
        ''' </summary>
        Private Function ReportLoadReportHeaders_DR(installationId As Integer, version As String) As SqlDataReader
            Dim sqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim sqlCommand As New SqlCommand("Report_LoadReportHeadersByInstallationId", sqlConnection)
            With sqlCommand.Parameters
                .Add("@InstallationId", SqlDbType.Int).Value = installationId
                .Add("@Version", SqlDbType.NVarChar, 12).Value = version
            End With


            sqlCommand.CommandType = CommandType.StoredProcedure
            sqlConnection.Open()
            ReportLoadReportHeaders_DR = sqlCommand.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Same list-building loop as the installation overload. Only the lookup key and the
        ''' procedure differ. It returns an empty list, not Nothing, when nothing matches.
        ''' </summary>
        Public Overrides Function LoadReportHeaders(customerName As String, encryptedDatabaseNameHash As Byte(), version As String) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.LicenseManager.Reporting.Report)
            Dim returnList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.LicenseManager.Reporting.Report)
            Dim dr As Report.ReportLoadReportHeaders = Nothing
            Try
                dr = New Report.ReportLoadReportHeaders(ReportLoadReportHeaders_DR(customerName, encryptedDatabaseNameHash, version))
                While dr.Read
                    Dim report As New GartaNia.Fundamentals.Model.LicenseManager.Reporting.Report(DatabaseProvider)
                    FillProperties(report, dr)
                    returnList.Add(report)
                End While
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try

            LoadReportHeaders = returnList
        End Function
        ''' <summary>
        ''' Header rows carry only these ten fields. Report, ReportByteArray, ParameterDefaultValues
        ''' and ShowMode keep whatever the new object holds.
        ''' </summary>
        Private Sub FillProperties(ObjectData As GartaNia.Fundamentals.Model.LicenseManager.Reporting.Report, dr As Report.ReportLoadReportHeaders)
            ' Each report in a header list is filled only through these assignments. The
            ' definition, parameter defaults and ShowMode are never touched here.
            With ObjectData
                .ReportId = dr.ReportId
                .ServerReportId = dr.ServerReportId
                .ReportName = dr.Name
                .Description = dr.Description
                .TableId = CType(dr.TableId, Enums.TableId)
                .Generic = dr.Generic
                .Active = dr.Active
                .ObjectDependent = dr.ObjectDependent
                .Created = dr.Created
                .LastEdited = dr.LastEdited
            End With

        End Sub
        ''' <summary>
        ''' Customer name is limited to 200 characters and the hash to 50 bytes, as in the
        ''' definition lookups. No report id is sent, because this procedure returns a list.
        ''' </summary>
        Private Function ReportLoadReportHeaders_DR(customerName As String, encryptedDatabaseNameHash As Byte(), version As String) As SqlDataReader
            Dim sqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim sqlCommand As New SqlCommand("Report_LoadReportHeaders", sqlConnection)

            With sqlCommand.Parameters
                .Add("@CustomerName", SqlDbType.NVarChar, 200).Value = customerName
                .Add("@DatabaseNameHash", SqlDbType.VarBinary, 50).Value = encryptedDatabaseNameHash
                .Add("@Version", SqlDbType.NVarChar, 12).Value = version
            End With

            sqlCommand.CommandType = CommandType.StoredProcedure
            sqlConnection.Open()
            ReportLoadReportHeaders_DR = sqlCommand.ExecuteReader(CommandBehavior.CloseConnection)
        End Function
        Public Overrides Function GenerateAndSave(report_id As Integer, parameters As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.LicenseManager.Reporting.ReportParameter)) As String
            Throw New NotImplementedException("GenerateAndSave Not Implemented ")
        End Function


        ''' <summary>
        ''' Returns a Report holding only the definition for the given report, customer, hash and
        ''' version, or Nothing when no row matches. Unlike LoadReportDefinition, it reads both
        ''' definition columns and keeps whichever form the stored row uses.
        ''' </summary>
        Public Overrides Function LoadReportDefinitionByCustomer(reportId As Integer, customerName As String, encryptedDatabaseNameHash As Byte(), version As String) As GartaNia.Fundamentals.Model.LicenseManager.Reporting.Report

            Dim report As GartaNia.Fundamentals.Model.LicenseManager.Reporting.Report = Nothing
            Dim dr As Report.LoadDefinitionByCustomer = Nothing

            Try
                dr = New Report.LoadDefinitionByCustomer(LoadReportDefinitionByCustomer_DR(reportId, customerName, encryptedDatabaseNameHash, version))
                ' The result carries only the definition, in one of its two forms. Every other
                ' property keeps what the new Report holds. If no row matches, Nothing is
                ' returned.
                If dr.Read Then
                    report = New GartaNia.Fundamentals.Model.LicenseManager.Reporting.Report(DatabaseProvider)
                    ' Here the check receives only the byte array, not a whole report as in the
                    ' LoadById overload of FillProperties.
                    If GartaNia.Fundamentals.Model.LicenseManager.Reporting.Report.ReportWasNotSavedAsByteAray(dr.ReportByteArray) Then
                        report.Report = dr.Report
                    Else
                        ' The stored bytes are taken as they are. Report keeps whatever the new
                        ' object holds.
                        report.ReportByteArray = dr.ReportByteArray
                    End If
                End If
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try

            LoadReportDefinitionByCustomer = report
        End Function
        ''' <summary>
        ''' Same four lookup parameters and size limits as the customer overload of
        ''' ReportLoadReportDefinition_DR, sent to Report_LoadReportDefinitionByCustomer.
        ''' </summary>
        Private Function LoadReportDefinitionByCustomer_DR(reportId As Integer, customerName As String, encryptedDatabaseNameHash As Byte(), version As String) As SqlDataReader
            Dim sqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim sqlCommand As New SqlCommand("Report_LoadReportDefinitionByCustomer", sqlConnection)

            With sqlCommand.Parameters
                .Add("@ReportId", SqlDbType.Int).Value = reportId
                .Add("@CustomerName", SqlDbType.NVarChar, 200).Value = customerName
                .Add("@DatabaseNameHash", SqlDbType.VarBinary, 50).Value = encryptedDatabaseNameHash
                .Add("@Version", SqlDbType.NVarChar, 12).Value = version
            End With

            sqlCommand.CommandType = CommandType.StoredProcedure
            sqlConnection.Open()
            LoadReportDefinitionByCustomer_DR = sqlCommand.ExecuteReader(CommandBehavior.CloseConnection)

        End Function

        ''' <summary>
        ''' Installation-based counterpart of LoadReportDefinitionByCustomer. The result has the
        ''' same shape: one form of the definition, or Nothing.
        ''' </summary>
        Public Overrides Function LoadReportDefinitionByInstallationId(reportId As Integer, installationId As Integer, version As String) As GartaNia.Fundamentals.Model.LicenseManager.Reporting.Report
            Dim report As GartaNia.Fundamentals.Model.LicenseManager.Reporting.Report = Nothing
            Dim dr As Report.LoadDefinitionByInstallationId = Nothing

            Try
                dr = New Report.LoadDefinitionByInstallationId(LoadDefinitionByInstallationId_DR(reportId, installationId, version))
                ' As in LoadReportDefinitionByCustomer, only the definition is set, in one form.
                ' If no row matches, Nothing is returned.
                If dr.Read Then
                    report = New GartaNia.Fundamentals.Model.LicenseManager.Reporting.Report(DatabaseProvider)
                    If GartaNia.Fundamentals.Model.LicenseManager.Reporting.Report.ReportWasNotSavedAsByteAray(dr.ReportByteArray) Then
                        report.Report = dr.Report
                    Else
                        report.ReportByteArray = dr.ReportByteArray
                    End If
                End If
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try

            LoadReportDefinitionByInstallationId = report
        End Function
        ''' <summary>
        ''' Calls the _2 procedure. Unlike Report_LoadReportDefinitionByInstallationId, which
        ''' LoadReportDefinition uses, it must return a ReportByteArray column, because the wrapper
        ''' looks that column up.
        ''' </summary>
        Private Function LoadDefinitionByInstallationId_DR(reportId As Integer, installationId As Integer, version As String) As SqlDataReader
            Dim sqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim sqlCommand As New SqlCommand("Report_LoadReportDefinitionByInstallationId_2", sqlConnection)

            With sqlCommand.Parameters
                .Add("@ReportId", SqlDbType.Int).Value = reportId
                .Add("@InstallationId", SqlDbType.Int).Value = installationId
                .Add("@Version", SqlDbType.NVarChar, 12).Value = version
            End With

            sqlCommand.CommandType = CommandType.StoredProcedure
            sqlConnection.Open()
            LoadDefinitionByInstallationId_DR = sqlCommand.ExecuteReader(CommandBehavior.CloseConnection)

        End Function
        ''' <summary>
        ''' Returns True for any nonzero return code from the procedure. If the command fails, the
        ''' connection is closed and the exception propagates, so the return line is not reached.
        ''' </summary>
        Public Overrides Function CheckIfSpecialModuleEnabledByInstallationId(installationId As Integer, moduleId As Integer) As Boolean

            ' Own connection, with the same open, execute and close shape as CheckName.
            Dim sqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim sqlCommand As New SqlCommand("Module_CheckIfSpecialModuleEnabled", sqlConnection)

            Try
                With sqlCommand.Parameters
                    .Add("@ModuleId", SqlDbType.Int).Value = moduleId
                    .Add("@InstallationId", SqlDbType.Int).Value = installationId
                    ' @ReturnBool is only the key under which the procedure's RETURN integer is
                    ' read back. It is not a procedure argument.
                    .Add("@ReturnBool", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                    ' CommandType is set inside the With on Parameters but is qualified with
                    ' sqlCommand, so it applies to the command itself.
                    sqlCommand.CommandType = CommandType.StoredProcedure
                End With

                sqlConnection.Open()
                sqlCommand.ExecuteNonQuery()
            Finally
                sqlConnection.Close()
            End Try

            ' The return value is read after Close. It was filled when ExecuteNonQuery completed.
            Return CBool(sqlCommand.Parameters("@ReturnBool").Value)
        End Function
        ''' <summary>
        ''' Typed row access for Report_LoadAll. Only this wrapper reads CustomerNames.
        ''' </summary>
        Private Class ReportLoadAll : Inherits Provider.StoredProcedureWrapperBase
            ''' <summary>
            ''' These fields hold column ordinals, not values. The properties below read the current
            ''' row through them.
            ''' </summary>
            Private _ReportId As Integer
            Private _ServerReportId As Integer
            Private _Name As Integer
            Private _Description As Integer
            Private _TableId As Integer
            Private _Generic As Integer
            Private _Active As Integer
            Private _ObjectDependent As Integer
            Private _Created As Integer
            Private _LastEdited As Integer
            Private _Report As Integer
            Private _VersionIds As Integer
            Private _CustomerIds As Integer
            Private _CustomerNames As Integer
            Private _GenerateAtStartup As Integer
            Private _ParameterDefaultValues As Integer
            Private _ShowMode As Integer

            Public Sub New(dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub
            ''' <summary>
            ''' Maps each column name to its position. The properties then use those positions to
            ''' read whichever row is current.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _ReportId = SQLDataReader.GetOrdinal("ReportId")
                ' A result set without a ServerReportId column still loads. ServerReportId then
                ' reads the ReportId column, so both properties return the same number. Every
                ' other column named here must be present, because SqlDataReader.GetOrdinal throws
                ' IndexOutOfRangeException for an unknown name.
                If ContainsColumn(SQLDataReader, "ServerReportId") Then
                    _ServerReportId = SQLDataReader.GetOrdinal("ServerReportId")
                Else
                    _ServerReportId = SQLDataReader.GetOrdinal("ReportId")
                End If
                _Name = SQLDataReader.GetOrdinal("Name")
                _Description = SQLDataReader.GetOrdinal("Description")
                _TableId = SQLDataReader.GetOrdinal("TableId")
                _Generic = SQLDataReader.GetOrdinal("Generic")
                _Active = SQLDataReader.GetOrdinal("Active")
                _ObjectDependent = SQLDataReader.GetOrdinal("ObjectDependent")
                _Created = SQLDataReader.GetOrdinal("Created")
                _LastEdited = SQLDataReader.GetOrdinal("LastEdited")
                _Report = SQLDataReader.GetOrdinal("Report")
                _VersionIds = SQLDataReader.GetOrdinal("VersionIds")
                _CustomerIds = SQLDataReader.GetOrdinal("CustomerIds")
                _CustomerNames = SQLDataReader.GetOrdinal("CustomerNames")

                _GenerateAtStartup = SQLDataReader.GetOrdinal("GenerateAtStartup")
                _ParameterDefaultValues = SQLDataReader.GetOrdinal("ParameterDefaultValues")
                _ShowMode = SQLDataReader.GetOrdinal("ShowMode")
            End Sub
            Public ReadOnly Property ReportId() As Integer
                Get
                    ' GetInteger reads the column at the stored ordinal from the current row. The
                    ' other getters follow the same pattern with their own types.
                    Return GetInteger(_ReportId)
                End Get
            End Property
            Public ReadOnly Property ServerReportId() As Integer
                Get
                    Return GetInteger(_ServerReportId)
                End Get
            End Property
            Public ReadOnly Property Name() As String
                Get
                    Return GetString(_Name)
                End Get
            End Property
            Public ReadOnly Property Description() As String
                Get
                    Return GetString(_Description)
                End Get
            End Property
            ''' <summary>
            ''' TableId is returned as a plain Integer. FillProperties does the cast to
            ''' Enums.TableId.
            ''' </summary>
            Public ReadOnly Property TableId() As Integer
                Get
                    Return GetInteger(_TableId)
                End Get
            End Property
            Public ReadOnly Property Generic() As Boolean
                Get
                    Return GetBoolean(_Generic)
                End Get
            End Property
            Public ReadOnly Property Active() As Boolean
                Get
                    Return GetBoolean(_Active)
                End Get
            End Property
            Public ReadOnly Property ObjectDependent() As Boolean
                Get
                    Return GetBoolean(_ObjectDependent)
                End Get
            End Property
            ''' <summary>
            ''' Created and LastEdited both come back as Date and FillProperties copies both, but
            ''' Save sends only Created.
            ''' </summary>
            Public ReadOnly Property Created() As Date
                Get
                    Return GetDateTime(_Created)
                End Get
            End Property
            Public ReadOnly Property LastEdited() As Date
                Get
                    Return GetDateTime(_LastEdited)
                End Get
            End Property
            ''' <summary>
            ''' The definition text. In this wrapper no byte-array column is read alongside it.
            ''' </summary>
            Public ReadOnly Property Report() As String
                Get
                    Return GetString(_Report)
                End Get
            End Property
            Public ReadOnly Property VersionIds() As String
                Get
                    Return GetString(_VersionIds)
                End Get
            End Property
            Public ReadOnly Property CustomerIds() As String
                Get
                    Return GetString(_CustomerIds)
                End Get
            End Property
            Public ReadOnly Property CustomerNames() As String
                Get
                    Return GetString(_CustomerNames)
                End Get
            End Property
            Public ReadOnly Property GenerateAtStartup As Boolean
                Get
                    Return GetBoolean(_GenerateAtStartup)
                End Get
            End Property
            ''' <summary>
            ''' Returned as the stored text. FillProperties turns it into values with
            ''' UnPackParameterDefaultValues.
            ''' </summary>
            Public ReadOnly Property ParameterDefaultValues As String
                Get
                    Return GetString(_ParameterDefaultValues)

                End Get
            End Property

            ''' <summary>
            ''' Read as an integer and then cast, so the column must hold a number.
            ''' </summary>
            Public ReadOnly Property ShowMode As ReportShowMode
                Get
                    ' As with TableId, a ShowMode value with no matching member is kept as its raw
                    ' number.
                    Return CType(GetInteger(_ShowMode), ReportShowMode)
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Unlike ReportLoadAll, this wrapper does not read VersionIds, CustomerIds or
        ''' CustomerNames. The procedure does not need to return those columns.
        ''' </summary>
        Private Class ReportLoadByType : Inherits Provider.StoredProcedureWrapperBase
            Private _ReportId As Integer
            Private _ServerReportId As Integer
            Private _Name As Integer
            Private _Description As Integer
            Private _TableId As Integer
            Private _Generic As Integer
            Private _Active As Integer
            Private _ObjectDependent As Integer
            Private _Created As Integer
            Private _LastEdited As Integer
            Private _Report As Integer
            Private _GenerateAtStartup As Integer
            Private _ParameterDefaultValues As Integer
            Private _ShowMode As Integer

            Public Sub New(dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub
            ''' <summary>
            ''' Same lookups as ReportLoadAll, without VersionIds, CustomerIds and CustomerNames.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _ReportId = SQLDataReader.GetOrdinal("ReportId")
                ' Same fallback as in ReportLoadAll: without a ServerReportId column,
                ' ServerReportId equals ReportId.
                If ContainsColumn(SQLDataReader, "ServerReportId") Then
                    _ServerReportId = SQLDataReader.GetOrdinal("ServerReportId")
                Else
                    _ServerReportId = SQLDataReader.GetOrdinal("ReportId")
                End If
                _Name = SQLDataReader.GetOrdinal("Name")
                _Description = SQLDataReader.GetOrdinal("Description")
                _TableId = SQLDataReader.GetOrdinal("TableId")
                _Generic = SQLDataReader.GetOrdinal("Generic")
                _Active = SQLDataReader.GetOrdinal("Active")
                _ObjectDependent = SQLDataReader.GetOrdinal("ObjectDependent")
                _Created = SQLDataReader.GetOrdinal("Created")
                _LastEdited = SQLDataReader.GetOrdinal("LastEdited")
                _Report = SQLDataReader.GetOrdinal("Report")
                _GenerateAtStartup = SQLDataReader.GetOrdinal("GenerateAtStartup")
                _ParameterDefaultValues = SQLDataReader.GetOrdinal("ParameterDefaultValues")
                _ShowMode = SQLDataReader.GetOrdinal("ShowMode")
            End Sub
            Public ReadOnly Property ReportId() As Integer
                Get
                    Return GetInteger(_ReportId)
                End Get
            End Property
            Public ReadOnly Property ServerReportId() As Integer
                Get
                    Return GetInteger(_ServerReportId)
                End Get
            End Property
            Public ReadOnly Property Name() As String
                Get
                    Return GetString(_Name)
                End Get
            End Property
            Public ReadOnly Property Description() As String
                Get
                    Return GetString(_Description)
                End Get
            End Property
            ''' <summary>
            ''' Returned as an Integer. The enum cast happens in FillProperties.
            ''' </summary>
            Public ReadOnly Property TableId() As Integer
                Get
                    Return GetInteger(_TableId)
                End Get
            End Property
            Public ReadOnly Property Generic() As Boolean
                Get
                    Return GetBoolean(_Generic)
                End Get
            End Property
            Public ReadOnly Property Active() As Boolean
                Get
                    Return GetBoolean(_Active)
                End Get
            End Property
            Public ReadOnly Property ObjectDependent() As Boolean
                Get
                    Return GetBoolean(_ObjectDependent)
                End Get
            End Property
            Public ReadOnly Property Created() As Date
                Get
                    Return GetDateTime(_Created)
                End Get
            End Property
            Public ReadOnly Property LastEdited() As Date
                Get
                    Return GetDateTime(_LastEdited)
                End Get
            End Property
            Public ReadOnly Property Report() As String
                Get
                    Return GetString(_Report)
                End Get
            End Property
            Public ReadOnly Property GenerateAtStartup As Boolean
                Get
                    Return GetBoolean(_GenerateAtStartup)
                End Get
            End Property
            Public ReadOnly Property ParameterDefaultValues As String
                Get
                    Return GetString(_ParameterDefaultValues)
                End Get
            End Property
            ''' <summary>
            ''' Same cast of the integer column as in ReportLoadAll.
            ''' </summary>
            Public ReadOnly Property ShowMode As ReportShowMode
                Get
                    Return CType(GetInteger(_ShowMode), ReportShowMode)
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Report_LoadById must return a ReportByteArray column, because this wrapper requires it.
        ''' </summary>
        Private Class ReportLoadById : Inherits Provider.StoredProcedureWrapperBase

            Private _ReportId As Integer
            Private _ServerReportId As Integer
            Private _Name As Integer
            Private _Description As Integer
            Private _TableId As Integer
            Private _Generic As Integer
            Private _Active As Integer
            Private _ObjectDependent As Integer
            Private _Created As Integer
            Private _LastEdited As Integer
            Private _Report As Integer
            Private _VersionIds As Integer
            Private _CustomerIds As Integer
            Private _GenerateAtStartup As Integer
            Private _ParameterDefaultValues As Integer
            Private _ShowMode As Integer
            ''' <summary>
            ''' Ordinal of the byte-array definition. ReportLoadAll and ReportLoadByType have no
            ''' such field.
            ''' </summary>
            Private _ReportByteArray As Integer

            Public Sub New(dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub
            ''' <summary>
            ''' Same lookups as ReportLoadAll, except CustomerNames, plus ReportByteArray.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _ReportId = SQLDataReader.GetOrdinal("ReportId")
                ' Same fallback: without a ServerReportId column, ServerReportId equals ReportId.
                If ContainsColumn(SQLDataReader, "ServerReportId") Then
                    _ServerReportId = SQLDataReader.GetOrdinal("ServerReportId")
                Else
                    _ServerReportId = SQLDataReader.GetOrdinal("ReportId")
                End If
                _Name = SQLDataReader.GetOrdinal("Name")
                _Description = SQLDataReader.GetOrdinal("Description")
                _TableId = SQLDataReader.GetOrdinal("TableId")
                _Generic = SQLDataReader.GetOrdinal("Generic")
                _Active = SQLDataReader.GetOrdinal("Active")
                _ObjectDependent = SQLDataReader.GetOrdinal("ObjectDependent")
                _Created = SQLDataReader.GetOrdinal("Created")
                _LastEdited = SQLDataReader.GetOrdinal("LastEdited")
                _Report = SQLDataReader.GetOrdinal("Report")
                _VersionIds = SQLDataReader.GetOrdinal("VersionIds")
                _CustomerIds = SQLDataReader.GetOrdinal("CustomerIds")
                _GenerateAtStartup = SQLDataReader.GetOrdinal("GenerateAtStartup")
                _ParameterDefaultValues = SQLDataReader.GetOrdinal("ParameterDefaultValues")
                _ShowMode = SQLDataReader.GetOrdinal("ShowMode")
                _ReportByteArray = SQLDataReader.GetOrdinal("ReportByteArray")
            End Sub
            Public ReadOnly Property ReportId() As Integer
                Get
                    Return GetInteger(_ReportId)
                End Get
            End Property
            Public ReadOnly Property ServerReportId() As Integer
                Get
                    Return GetInteger(_ServerReportId)
                End Get
            End Property
            Public ReadOnly Property Name() As String
                Get
                    Return GetString(_Name)
                End Get
            End Property
            Public ReadOnly Property Description() As String
                Get
                    Return GetString(_Description)
                End Get
            End Property
            Public ReadOnly Property TableId() As Integer
                Get
                    Return GetInteger(_TableId)
                End Get
            End Property
            Public ReadOnly Property Generic() As Boolean
                Get
                    Return GetBoolean(_Generic)
                End Get
            End Property
            Public ReadOnly Property Active() As Boolean
                Get
                    Return GetBoolean(_Active)
                End Get
            End Property
            Public ReadOnly Property ObjectDependent() As Boolean
                Get
                    Return GetBoolean(_ObjectDependent)
                End Get
            End Property
            Public ReadOnly Property Created() As Date
                Get
                    Return GetDateTime(_Created)
                End Get
            End Property
            Public ReadOnly Property LastEdited() As Date
                Get
                    Return GetDateTime(_LastEdited)
                End Get
            End Property
            Public ReadOnly Property Report() As String
                Get
                    Return GetString(_Report)
                End Get
            End Property
            Public ReadOnly Property VersionIds() As String
                Get
                    Return GetString(_VersionIds)
                End Get
            End Property
            Public ReadOnly Property CustomerIds() As String
                Get
                    Return GetString(_CustomerIds)
                End Get
            End Property
            Public ReadOnly Property GenerateAtStartup As Boolean
                Get
                    Return GetBoolean(_GenerateAtStartup)
                End Get
            End Property
            Public ReadOnly Property ParameterDefaultValues As String
                Get
                    Return GetString(_ParameterDefaultValues)

                End Get
            End Property

            Public ReadOnly Property ShowMode As Enums.ReportShowMode
                Get
                    Return CType(GetInteger(_ShowMode), Enums.ReportShowMode)
                End Get
            End Property

            ''' <summary>
            ''' GetByteArray reads the column at that ordinal. Save treats a Nothing ReportByteArray
            ''' as having no byte-array definition.
            ''' </summary>
            Public ReadOnly Property ReportByteArray As Byte()
                Get
                    Return GetByteArray(_ReportByteArray)
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Reads only the Report column. Definitions stored as byte arrays have no byte-array path
        ''' through this wrapper.
        ''' </summary>
        Private Class ReportLoadReportDefinition : Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' The only ordinal this wrapper keeps. Any other columns in the result set are
            ''' ignored.
            ''' </summary>
            Private _Report As Integer

            Public Sub New(dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub
            Protected Overrides Sub GetOrdinal()
                _Report = SQLDataReader.GetOrdinal("Report")
            End Sub
            Public ReadOnly Property Report() As String
                Get
                    Return GetString(_Report)
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Typed row access for both header procedures. It looks up only the ten metadata columns,
        ''' so those procedures do not need to return Report, ReportByteArray or the other
        ''' definition columns.
        ''' </summary>
        Private Class ReportLoadReportHeaders : Inherits Provider.StoredProcedureWrapperBase

            Private _ReportId As Integer
            Private _ServerReportId As Integer
            Private _Name As Integer
            Private _Description As Integer
            Private _TableId As Integer
            Private _Generic As Integer
            Private _Active As Integer
            Private _ObjectDependent As Integer
            Private _Created As Integer
            Private _LastEdited As Integer

            Public Sub New(dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub
            Protected Overrides Sub GetOrdinal()
                _ReportId = SQLDataReader.GetOrdinal("ReportId")
                ' Same fallback: without a ServerReportId column, ServerReportId equals ReportId.
                If ContainsColumn(SQLDataReader, "ServerReportId") Then
                    _ServerReportId = SQLDataReader.GetOrdinal("ServerReportId")
                Else
                    _ServerReportId = SQLDataReader.GetOrdinal("ReportId")
                End If
                _Name = SQLDataReader.GetOrdinal("Name")
                _Description = SQLDataReader.GetOrdinal("Description")
                _TableId = SQLDataReader.GetOrdinal("TableId")
                _Generic = SQLDataReader.GetOrdinal("Generic")
                _Active = SQLDataReader.GetOrdinal("Active")
                _ObjectDependent = SQLDataReader.GetOrdinal("ObjectDependent")
                _Created = SQLDataReader.GetOrdinal("Created")
                _LastEdited = SQLDataReader.GetOrdinal("LastEdited")
            End Sub
            ''' <summary>
            ''' Like the other wrappers, ReportId and ServerReportId share one ordinal when the
            ''' result set has no ServerReportId column.
            ''' </summary>
            Public ReadOnly Property ReportId() As Integer
                Get
                    Return GetInteger(_ReportId)
                End Get
            End Property
            Public ReadOnly Property ServerReportId() As Integer
                Get
                    Return GetInteger(_ServerReportId)
                End Get
            End Property
            Public ReadOnly Property Name() As String
                Get
                    Return GetString(_Name)
                End Get
            End Property
            Public ReadOnly Property Description() As String
                Get
                    Return GetString(_Description)
                End Get
            End Property
            Public ReadOnly Property TableId() As Integer
                Get
                    Return GetInteger(_TableId)
                End Get
            End Property
            Public ReadOnly Property Generic() As Boolean
                Get
                    Return GetBoolean(_Generic)
                End Get
            End Property
            Public ReadOnly Property Active() As Boolean
                Get
                    Return GetBoolean(_Active)
                End Get
            End Property
            Public ReadOnly Property ObjectDependent() As Boolean
                Get
                    Return GetBoolean(_ObjectDependent)
                End Get
            End Property
            Public ReadOnly Property Created() As Date
                Get
                    Return GetDateTime(_Created)
                End Get
            End Property
            Public ReadOnly Property LastEdited() As Date
                Get
                    Return GetDateTime(_LastEdited)
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Both columns are required. Which one holds the definition is decided by the caller
        ''' through ReportWasNotSavedAsByteAray.
        ''' </summary>
        Private Class LoadDefinitionByCustomer : Inherits Provider.StoredProcedureWrapperBase
            Private _Report As Integer
            Private _ReportByteArray As Integer

            Public Sub New(dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub
            ''' <summary>
            ''' Both lookups must succeed, so the procedure has to return Report and ReportByteArray
            ''' even when one of them is NULL.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _Report = SQLDataReader.GetOrdinal("Report")
                _ReportByteArray = SQLDataReader.GetOrdinal("ReportByteArray")
            End Sub
            Public ReadOnly Property Report() As String
                Get
                    Return GetString(_Report)
                End Get
            End Property
            Public ReadOnly Property ReportByteArray() As Byte()
                Get
                    Return GetByteArray(_ReportByteArray)
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Same two columns as LoadDefinitionByCustomer, read from the _2 installation procedure.
        ''' Both columns must be present.
        ''' </summary>
        Private Class LoadDefinitionByInstallationId : Inherits Provider.StoredProcedureWrapperBase
            Private _Report As Integer
            Private _ReportByteArray As Integer

            Public Sub New(dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub
            Protected Overrides Sub GetOrdinal()
                ' As in LoadDefinitionByCustomer, a missing Report or ReportByteArray column stops
                ' the load.
                _Report = SQLDataReader.GetOrdinal("Report")
                _ReportByteArray = SQLDataReader.GetOrdinal("ReportByteArray")
            End Sub
            Public ReadOnly Property Report() As String
                Get
                    Return GetString(_Report)
                End Get
            End Property
            Public ReadOnly Property ReportByteArray() As Byte()
                Get
                    Return GetByteArray(_ReportByteArray)
                End Get
            End Property
        End Class
    End Class
#End Region

End Namespace
