' Reads, saves and deletes workflow version records in SQL Server through stored procedures,
' turning each result row into a Fundamentals.Model.Workflow.WorkflowVersion. Each public load
' method calls a private _DR helper that opens its own connection and returns a SqlDataReader with
' CommandBehavior.CloseConnection. The method then wraps that reader in a nested class matching
' the procedure and copies each row into a new model object through the FillProperties overload
' for that wrapper type. Save and Delete run their procedure directly with ExecuteNonQuery on a
' connection they open and close themselves. All connection details and the creating user's id
' come from the provider passed to the constructor.
Imports Microsoft.Data.SqlClient
Imports CommonEnums
Imports System
Imports System.IO
Imports System.Text
Imports System.IO.Compression

Namespace Model.Providers.Database

    ''' <summary>
    ''' Database-backed implementation of the workflow version provider; each override sends its
    ''' request to a stored procedure of the same base name, such as WorkflowVersion_LoadById.
    ''' </summary>
    Public Class WorkflowVersion
        Inherits Fundamentals.Model.Providers.WorkflowVersion



#Region "Constructor"
        ''' <summary>
        ''' Hands the provider to the base class, where DatabaseProvider reads it back; every method
        ''' below depends on it for the connection string.
        ''' </summary>
        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub
#End Region

#Region "Private Variables and Properites"

        ''' <summary>
        ''' Returns the inherited Provider so callers here can reach ConnectionString and UserId and
        ''' pass it on to WorkflowVersion.Create.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider() As Provider
            Get
                Return Provider
            End Get
        End Property

#End Region

#Region "Load"

        ''' <summary>
        ''' Returns every row that WorkflowVersion_LoadByWorkflowId yields for the workflow, in the
        ''' order the procedure sends them; a workflow with no rows gives an empty list, not
        ''' Nothing.
        ''' </summary>
        Public Overrides Function LoadByWorkflowId(ByVal workflowId As Integer) As GartaNiaObjectList(Of Fundamentals.Model.Workflow.WorkflowVersion)
            Dim returnObjectList As New GartaNiaObjectList(Of Fundamentals.Model.Workflow.WorkflowVersion)

            ' Declared outside the Try so the Finally block can see it; if opening the reader
            ' throws, it is still Nothing and the Finally skips the Close.
            Dim dr As WorkflowVersionLoadByWorkflowId

            Try

                ' The _DR helper opens the connection and runs the procedure; the wrapper then
                ' reads the columns through ordinals it resolves from the column names.
                dr = New WorkflowVersionLoadByWorkflowId(WorkflowVersionLoadByWorkflowId_DR(workflowId))
                ' Each row gets a fresh model object, so three rows for one workflow produce three
                ' separate list entries rather than one object overwritten three times.
                Do While dr.Read
                    Dim objectData As Fundamentals.Model.Workflow.WorkflowVersion = Fundamentals.Model.Workflow.WorkflowVersion.Create(DatabaseProvider)
                    FillProperties(objectData, dr)
                    returnObjectList.Add(objectData)
                Loop
            Finally

                ' Runs whether the loop finished or threw, so the reader is released even when a
                ' column read fails; because the reader was opened with CloseConnection, releasing
                ' it also ends the connection the helper opened.
                If Not dr Is Nothing Then
                    dr.Close()
                End If

            End Try

            ' The list is fully built before the reader closes, so it stays usable after the
            ' connection is gone.
            Return returnObjectList


        End Function


        ''' <summary>
        ''' Returns the row chosen by WorkflowVersion_LoadLatestVersion, or Nothing when the
        ''' procedure returns no row, since the local is never assigned in that case.
        ''' </summary>
        Public Overrides Function LoadLatestVersion(ByVal workflowId As Integer) As Fundamentals.Model.Workflow.WorkflowVersion
            Dim returnObjectList As Fundamentals.Model.Workflow.WorkflowVersion

            Dim dr As WorkflowVersionLoadLatestVersion

            Try

                dr = New WorkflowVersionLoadLatestVersion(WorkflowVersionLoadLatestVersion_DR(workflowId))
                ' The loop keeps only the last row: if the procedure returned versions 1, 2 and 3
                ' in that order, each pass replaces the object and version 3 is what comes back.
                ' The method relies on the procedure to put the wanted row last or return just
                ' one.
                Do While dr.Read
                    returnObjectList = Fundamentals.Model.Workflow.WorkflowVersion.Create(DatabaseProvider)
                    FillProperties(returnObjectList, dr)
                Loop
            Finally

                If Not dr Is Nothing Then
                    dr.Close()
                End If

            End Try

            ' Callers must check for Nothing, because an unknown workflow id leaves this variable
            ' unassigned.
            Return returnObjectList


        End Function


        ''' <summary>
        ''' Same pattern as LoadLatestVersion, but against
        ''' WorkflowVersion_LoadLatestPublishedVersion; any filtering on the Published flag happens
        ''' inside that procedure, not here.
        ''' </summary>
        Public Overrides Function LoadLatestPublishedVersion(ByVal workflowId As Integer) As Fundamentals.Model.Workflow.WorkflowVersion
            Dim returnObjectList As Fundamentals.Model.Workflow.WorkflowVersion

            Dim dr As WorkflowVersionLoadLatestPublishedVersion

            Try

                ' If several rows come back, only the last one read survives the loop; no rows
                ' means Nothing is returned.
                dr = New WorkflowVersionLoadLatestPublishedVersion(WorkflowVersionLoadLatestPublishedVersion_DR(workflowId))
                Do While dr.Read
                    returnObjectList = Fundamentals.Model.Workflow.WorkflowVersion.Create(DatabaseProvider)
                    FillProperties(returnObjectList, dr)
                Loop
            Finally

                If Not dr Is Nothing Then
                    dr.Close()
                End If

            End Try

            ' Nothing here means the workflow has no row from the published-version procedure.
            Return returnObjectList

        End Function


#End Region

#Region "Delete"

        ''' <summary>
        ''' Removes one version by id through WorkflowVersion_Delete; the result of ExecuteNonQuery
        ''' is not checked, so deleting an id with no row completes quietly.
        ''' </summary>
        Public Overrides Sub Delete(ByVal workflowVersionId As Integer)

            Dim objectConnection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim objectCommand As New SqlCommand("WorkflowVersion_Delete", objectConnection)

            ' The stored procedure receives only the version id; any cleanup of related rows is
            ' the procedure's job.
            objectCommand.Parameters.Add("@WorkflowVersionId", SqlDbType.Int).Value = workflowVersionId

            objectCommand.CommandType = CommandType.StoredProcedure

            ' Opened before the Try, so the Finally only ever closes a connection that actually
            ' opened.
            objectConnection.Open()

            Try
                ' Any SQL error propagates to the caller after the Finally closes the connection.
                objectCommand.ExecuteNonQuery()
            Finally
                objectConnection.Close()
            End Try

        End Sub

#End Region

#Region "Get"
        ''' <summary>
        ''' Fetches one version by its id; an id with no matching row returns Nothing.
        ''' </summary>
        Public Overrides Function LoadById(ByVal workflowVersionId As Integer) As Fundamentals.Model.Workflow.WorkflowVersion

            Dim returnObjectList As Fundamentals.Model.Workflow.WorkflowVersion

            Dim dr As WorkflowVersionLoadById

            Try

                dr = New WorkflowVersionLoadById(WorkflowVersionLoadById_DR(workflowVersionId))
                ' If the procedure ever returned more than one row for the id, the last one read
                ' is the one returned.
                Do While dr.Read
                    returnObjectList = Fundamentals.Model.Workflow.WorkflowVersion.Create(DatabaseProvider)
                    FillProperties(returnObjectList, dr)
                Loop
            Finally

                If Not dr Is Nothing Then
                    dr.Close()
                End If

            End Try

            Return returnObjectList

        End Function
#End Region

#Region "Save"

        ''' <summary>
        ''' Sends every field of the model to WorkflowVersion_Save and takes the procedure's return
        ''' value as the version's id, writing it back onto the passed object as well as returning
        ''' it.
        ''' </summary>
        Public Overrides Function Save(ByVal workflowVersion As Fundamentals.Model.Workflow.WorkflowVersion) As Integer

            Dim objectConnection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim objectCommand As New SqlCommand("WorkflowVersion_Save", objectConnection)

            With objectCommand.Parameters

                ' The current id is sent as given; how the procedure treats it, as an insert or an
                ' update, is decided on the server.
                .Add("@WorkflowVersionId", SqlDbType.Int).Value = workflowVersion.WorkflowVersionId
                .Add("@WorkflowId", SqlDbType.Int).Value = workflowVersion.WorkflowId
                .Add("@Version", SqlDbType.Int).Value = workflowVersion.Version
                ' Byte arrays go as Image parameters, which lets large files pass without a
                ' declared size; the same type is used for all five file columns.
                .Add("@XomlFile", SqlDbType.Image).Value = workflowVersion.XomlFile
                .Add("@Published", SqlDbType.Bit).Value = workflowVersion.Published
                .Add("@PublishedFile", SqlDbType.Image).Value = workflowVersion.PublishedFile
                ' The declared size of 500 matches the parameter used by LoadByPublishedFileName,
                ' so names saved here can be found again through that lookup.
                .Add("@PublishedFileName", SqlDbType.NVarChar, 500).Value = workflowVersion.PublishedFileName
                .Add("@RulesFile", SqlDbType.Image).Value = workflowVersion.RulesFile
                .Add("@CodeBesideFile", SqlDbType.Image).Value = workflowVersion.CodeBesideFile
                .Add("@CodeBesidePartialFile", SqlDbType.Image).Value = workflowVersion.CodeBesidePartialFile
                ' The author of the save is taken from the provider's user, not from the model
                ' object, so the same model saved through two providers records different users.
                .Add("@CreatedBy", SqlDbType.Int).Value = DatabaseProvider.UserId
                ' A ReturnValue parameter captures the integer from the procedure's RETURN
                ' statement; it is only filled once the command has finished executing.
                .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

            End With

            objectCommand.CommandType = CommandType.StoredProcedure
            objectConnection.Open()
            Try
                ' ExecuteNonQuery is used because the new id comes back through @ReturnId, not
                ' through a result set.
                objectCommand.ExecuteNonQuery()
            Finally
                objectConnection.Close()
            End Try

            ' Read after the Finally has closed the connection; return values stay on the
            ' parameter after execution. If the procedure returns 42, the model's
            ' WorkflowVersionId becomes 42 and 42 is returned.
            workflowVersion.WorkflowVersionId = CType(objectCommand.Parameters.Item("@ReturnId").Value, Integer)

            ' Dispose follows the explicit Close above; it is reached only when the execute and
            ' the cast both succeed.
            objectConnection.Dispose()

            Return workflowVersion.WorkflowVersionId

        End Function

#End Region

#Region "Private Functions"

        ''' <summary>
        ''' Copies the ten columns of the current LoadById row onto the model object in place;
        ''' overload resolution on the wrapper type selects this copy. Each wrapper exposes the same
        ''' ten properties but shares no type declaring them, so a new column must be added to all
        ''' five overloads and all five wrappers.
        ''' </summary>
        Private Sub FillProperties(ByRef objectData As Fundamentals.Model.Workflow.WorkflowVersion, ByVal dr As WorkflowVersionLoadById)

            With objectData
                .WorkflowVersionId = dr.WorkflowVersionId
                .WorkflowId = dr.WorkflowId
                .Version = dr.Version
                .XomlFile = dr.XomlFile
                .Published = dr.Published
                .PublishedFile = dr.PublishedFile
                .PublishedFileName = dr.PublishedFileName
                .RulesFile = dr.RulesFile
                .CodeBesideFile = dr.CodeBesideFile
                .CodeBesidePartialFile = dr.CodeBesidePartialFile
            End With

        End Sub



        ''' <summary>
        ''' Same column copy as the other overloads, selected when LoadByPublishedFileName passes
        ''' its wrapper; it reads the row the reader currently points at, so it must run inside the
        ''' Read loop.
        ''' </summary>
        Private Sub FillProperties(ByRef objectData As Fundamentals.Model.Workflow.WorkflowVersion, ByVal dr As WorkflowVersionPublishedFileName)

            With objectData
                .WorkflowVersionId = dr.WorkflowVersionId
                .WorkflowId = dr.WorkflowId
                .Version = dr.Version
                .XomlFile = dr.XomlFile
                .Published = dr.Published
                .PublishedFile = dr.PublishedFile
                .PublishedFileName = dr.PublishedFileName
                .RulesFile = dr.RulesFile
                .CodeBesideFile = dr.CodeBesideFile
                .CodeBesidePartialFile = dr.CodeBesidePartialFile
            End With

        End Sub


        ''' <summary>
        ''' Column copy used by LoadLatestVersion; called once per row, so with several rows the
        ''' final object reflects only the last.
        ''' </summary>
        Private Sub FillProperties(ByRef objectData As Fundamentals.Model.Workflow.WorkflowVersion, ByVal dr As WorkflowVersionLoadLatestVersion)

            With objectData
                .WorkflowVersionId = dr.WorkflowVersionId
                .WorkflowId = dr.WorkflowId
                .Version = dr.Version
                .XomlFile = dr.XomlFile
                .Published = dr.Published
                .PublishedFile = dr.PublishedFile
                .PublishedFileName = dr.PublishedFileName
                .RulesFile = dr.RulesFile
                .CodeBesideFile = dr.CodeBesideFile
                .CodeBesidePartialFile = dr.CodeBesidePartialFile
            End With

        End Sub

        ''' <summary>
        ''' Column copy used by LoadLatestPublishedVersion; the Published value comes straight from
        ''' the row, with no check here that it is true.
        ''' </summary>
        Private Sub FillProperties(ByRef objectData As Fundamentals.Model.Workflow.WorkflowVersion, ByVal dr As WorkflowVersionLoadLatestPublishedVersion)

            With objectData
                .WorkflowVersionId = dr.WorkflowVersionId
                .WorkflowId = dr.WorkflowId
                .Version = dr.Version
                .XomlFile = dr.XomlFile
                .Published = dr.Published
                .PublishedFile = dr.PublishedFile
                .PublishedFileName = dr.PublishedFileName
                .RulesFile = dr.RulesFile
                .CodeBesideFile = dr.CodeBesideFile
                .CodeBesidePartialFile = dr.CodeBesidePartialFile
            End With

        End Sub

        ''' <summary>
        ''' Column copy used by LoadByWorkflowId, run once for each row so every list entry gets its
        ''' own values.
        ''' </summary>
        Private Sub FillProperties(ByRef objectData As Fundamentals.Model.Workflow.WorkflowVersion, ByVal dr As WorkflowVersionLoadByWorkflowId)

            With objectData
                .WorkflowVersionId = dr.WorkflowVersionId
                .WorkflowId = dr.WorkflowId
                .Version = dr.Version
                .XomlFile = dr.XomlFile
                .Published = dr.Published
                .PublishedFile = dr.PublishedFile
                .PublishedFileName = dr.PublishedFileName
                .RulesFile = dr.RulesFile
                .CodeBesideFile = dr.CodeBesideFile
                .CodeBesidePartialFile = dr.CodeBesidePartialFile
            End With

        End Sub

        ''' <summary>
        ''' Opens a new connection and starts WorkflowVersion_LoadLatestPublishedVersion for the
        ''' workflow; the caller owns the returned reader and must close it to release the
        ''' connection.
        ''' </summary>
        Private Function WorkflowVersionLoadLatestPublishedVersion_DR(ByVal workflowId As Integer) As SqlDataReader

            Dim objectConnection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim objectCommand As New SqlCommand("WorkflowVersion_LoadLatestPublishedVersion", objectConnection)

            objectCommand.Parameters.Add("@WorkflowId", SqlDbType.Int).Value = workflowId

            objectCommand.CommandType = CommandType.StoredProcedure
            objectConnection.Open()
            ' CloseConnection ties the connection's lifetime to the reader, so the connection
            ' local can go out of scope here without leaking once the reader is closed.
            Return objectCommand.ExecuteReader(CommandBehavior.CloseConnection)

        End Function


        ''' <summary>
        ''' Opens a new connection and starts WorkflowVersion_LoadByWorkflowId; the returned reader
        ''' holds the connection open until the caller closes it.
        ''' </summary>
        Private Function WorkflowVersionLoadByWorkflowId_DR(ByVal workflowId As Integer) As SqlDataReader

            Dim objectConnection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim objectCommand As New SqlCommand("WorkflowVersion_LoadByWorkflowId", objectConnection)

            objectCommand.Parameters.Add("@WorkflowId", SqlDbType.Int).Value = workflowId

            objectCommand.CommandType = CommandType.StoredProcedure
            objectConnection.Open()
            Return objectCommand.ExecuteReader(CommandBehavior.CloseConnection)

        End Function

        ''' <summary>
        ''' Opens a new connection and starts WorkflowVersion_LoadLatestVersion; closing the
        ''' returned reader is what frees the connection.
        ''' </summary>
        Private Function WorkflowVersionLoadLatestVersion_DR(ByVal workflowId As Integer) As SqlDataReader

            Dim objectConnection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim objectCommand As New SqlCommand("WorkflowVersion_LoadLatestVersion", objectConnection)

            objectCommand.Parameters.Add("@WorkflowId", SqlDbType.Int).Value = workflowId

            objectCommand.CommandType = CommandType.StoredProcedure
            objectConnection.Open()
            Return objectCommand.ExecuteReader(CommandBehavior.CloseConnection)

        End Function


        ''' <summary>
        ''' Opens a new connection and starts WorkflowVersion_LoadById with the version id; the
        ''' caller must close the reader to close the connection.
        ''' </summary>
        Private Function WorkflowVersionLoadById_DR(ByVal workflowVersionId As Integer) As SqlDataReader

            Dim objectConnection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim objectCommand As New SqlCommand("WorkflowVersion_LoadById", objectConnection)

            objectCommand.Parameters.Add("@WorkflowVersionId", SqlDbType.Int).Value = workflowVersionId

            objectCommand.CommandType = CommandType.StoredProcedure
            objectConnection.Open()
            Return objectCommand.ExecuteReader(CommandBehavior.CloseConnection)

        End Function

#End Region

#Region "LoadByPublishedFileName"

        ''' <summary>
        ''' Finds the version whose published file name matches, returning Nothing when the
        ''' procedure yields no row and the last row read when it yields several.
        ''' </summary>
        Public Overrides Function LoadByPublishedFileName(ByVal publishedFileName As String) As Fundamentals.Model.Workflow.WorkflowVersion

            Dim returnObjectList As Fundamentals.Model.Workflow.WorkflowVersion

            Dim dr As WorkflowVersionPublishedFileName

            Try

                ' The name is passed through unchanged; any matching rule, such as case handling,
                ' belongs to the stored procedure and the column's collation.
                dr = New WorkflowVersionPublishedFileName(WorkflowVersionPublishedFileName_DR(publishedFileName))
                Do While dr.Read
                    returnObjectList = Fundamentals.Model.Workflow.WorkflowVersion.Create(DatabaseProvider)
                    FillProperties(returnObjectList, dr)
                Loop
            Finally

                If Not dr Is Nothing Then
                    dr.Close()
                End If

            End Try

            ' Nothing here means no row matched the given published file name.
            Return returnObjectList

        End Function

        ''' <summary>
        ''' Opens a new connection and starts WorkflowVersion_LoadByPublishedFileName; the returned
        ''' reader keeps the connection until it is closed.
        ''' </summary>
        Private Function WorkflowVersionPublishedFileName_DR(ByVal publishedFileName As String) As SqlDataReader

            Dim objectConnection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim objectCommand As New SqlCommand("WorkflowVersion_LoadByPublishedFileName", objectConnection)

            ' The parameter name is lower-camel here, unlike the other parameters; SQL Server
            ' matches procedure parameter names without regard to case under the usual collations.
            objectCommand.Parameters.Add("@publishedFileName", SqlDbType.NVarChar, 500).Value = publishedFileName

            objectCommand.CommandType = CommandType.StoredProcedure
            objectConnection.Open()
            Return objectCommand.ExecuteReader(CommandBehavior.CloseConnection)

        End Function
#End Region

#Region "Wrapper Classes"

        ''' <summary>
        ''' Typed view over a row from WorkflowVersion_LoadLatestPublishedVersion; Read and Close
        ''' come from StoredProcedureWrapperBase, and the properties read the current row through
        ''' GartaNiaDB.
        ''' </summary>
        Private Class WorkflowVersionLoadLatestPublishedVersion
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' These fields hold column ordinals, not data: each is the position of the named
            ''' column in the result set, filled by GetOrdinal.
            ''' </summary>
            Private _WorkflowVersionId As Integer
            Private _WorkflowId As Integer
            Private _Version As Integer
            ''' <summary>
            ''' An Integer ordinal even though the column is binary; XomlFile below uses it to pull
            ''' the bytes.
            ''' </summary>
            Private _XomlFile As Integer
            Private _Published As Integer
            Private _PublishedFile As Integer
            Private _PublishedFileName As Integer
            Private _RulesFile As Integer
            Private _CodeBesideFile As Integer
            Private _CodeBesidePartialFile As Integer

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Resolves each expected column name to its position; a procedure whose result lacks
            ''' one of these ten names fails here rather than on a later read.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _WorkflowVersionId = GartaNiaDB.SQLDataReader.GetOrdinal("WorkflowVersionId")
                _WorkflowId = GartaNiaDB.SQLDataReader.GetOrdinal("WorkflowId")
                _Version = GartaNiaDB.SQLDataReader.GetOrdinal("Version")
                _XomlFile = GartaNiaDB.SQLDataReader.GetOrdinal("XomlFile")
                _Published = GartaNiaDB.SQLDataReader.GetOrdinal("Published")
                _PublishedFile = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedFile")
                _PublishedFileName = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedFileName")
                _RulesFile = GartaNiaDB.SQLDataReader.GetOrdinal("RulesFile")
                _CodeBesideFile = GartaNiaDB.SQLDataReader.GetOrdinal("CodeBesideFile")
                _CodeBesidePartialFile = GartaNiaDB.SQLDataReader.GetOrdinal("CodeBesidePartialFile")
            End Sub

            ''' <summary>
            ''' Reads by the cached ordinal, so column order in the procedure can change freely as
            ''' long as the names stay the same.
            ''' </summary>
            Public ReadOnly Property WorkflowVersionId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WorkflowVersionId)
                End Get
            End Property

            Public ReadOnly Property WorkflowId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WorkflowId)
                End Get
            End Property

            Public ReadOnly Property Version() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Version)
                End Get
            End Property

            ''' <summary>
            ''' Returns the binary column as a byte array through GartaNiaDB; how a NULL column is
            ''' represented is decided by GetByteArray.
            ''' </summary>
            Public ReadOnly Property XomlFile() As Byte()
                Get
                    Return GartaNiaDB.GetByteArray(_XomlFile)
                End Get
            End Property

            ''' <summary>
            ''' The bit column is read as a Boolean; how NULL maps is left to GetBoolean.
            ''' </summary>
            Public ReadOnly Property Published() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Published)
                End Get
            End Property

            Public ReadOnly Property PublishedFile() As Byte()
                Get
                    Return GartaNiaDB.GetByteArray(_PublishedFile)
                End Get
            End Property

            ''' <summary>
            ''' The only string column in the row; values saved through Save are limited by its
            ''' 500-character parameter.
            ''' </summary>
            Public ReadOnly Property PublishedFileName() As String
                Get
                    Return GartaNiaDB.GetString(_PublishedFileName)
                End Get
            End Property

            Public ReadOnly Property RulesFile() As Byte()
                Get
                    Return GartaNiaDB.GetByteArray(_RulesFile)
                End Get
            End Property

            Public ReadOnly Property CodeBesideFile() As Byte()
                Get
                    Return GartaNiaDB.GetByteArray(_CodeBesideFile)
                End Get
            End Property

            Public ReadOnly Property CodeBesidePartialFile() As Byte()
                Get
                    Return GartaNiaDB.GetByteArray(_CodeBesidePartialFile)
                End Get
            End Property


        End Class

        ''' <summary>
        ''' Typed view over rows from WorkflowVersion_LoadByWorkflowId; it reads one row at a time
        ''' as the caller advances it, so its properties change with each Read.
        ''' </summary>
        Private Class WorkflowVersionLoadByWorkflowId
            Inherits Provider.StoredProcedureWrapperBase

            Private _WorkflowVersionId As Integer
            Private _WorkflowId As Integer
            Private _Version As Integer
            Private _XomlFile As Integer
            Private _Published As Integer
            Private _PublishedFile As Integer
            Private _PublishedFileName As Integer
            Private _RulesFile As Integer
            Private _CodeBesideFile As Integer
            Private _CodeBesidePartialFile As Integer

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Caches ordinals for the ten columns; a column renamed in the procedure must be
            ''' renamed here and in the property getters' source names together.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _WorkflowVersionId = GartaNiaDB.SQLDataReader.GetOrdinal("WorkflowVersionId")
                _WorkflowId = GartaNiaDB.SQLDataReader.GetOrdinal("WorkflowId")
                _Version = GartaNiaDB.SQLDataReader.GetOrdinal("Version")
                _XomlFile = GartaNiaDB.SQLDataReader.GetOrdinal("XomlFile")
                _Published = GartaNiaDB.SQLDataReader.GetOrdinal("Published")
                _PublishedFile = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedFile")
                _PublishedFileName = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedFileName")
                _RulesFile = GartaNiaDB.SQLDataReader.GetOrdinal("RulesFile")
                _CodeBesideFile = GartaNiaDB.SQLDataReader.GetOrdinal("CodeBesideFile")
                _CodeBesidePartialFile = GartaNiaDB.SQLDataReader.GetOrdinal("CodeBesidePartialFile")
            End Sub

            Public ReadOnly Property WorkflowVersionId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WorkflowVersionId)
                End Get
            End Property

            Public ReadOnly Property WorkflowId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WorkflowId)
                End Get
            End Property

            Public ReadOnly Property Version() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Version)
                End Get
            End Property

            Public ReadOnly Property XomlFile() As Byte()
                Get
                    Return GartaNiaDB.GetByteArray(_XomlFile)
                End Get
            End Property

            Public ReadOnly Property Published() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Published)
                End Get
            End Property

            Public ReadOnly Property PublishedFile() As Byte()
                Get
                    Return GartaNiaDB.GetByteArray(_PublishedFile)
                End Get
            End Property

            Public ReadOnly Property PublishedFileName() As String
                Get
                    Return GartaNiaDB.GetString(_PublishedFileName)
                End Get
            End Property

            Public ReadOnly Property RulesFile() As Byte()
                Get
                    Return GartaNiaDB.GetByteArray(_RulesFile)
                End Get
            End Property

            Public ReadOnly Property CodeBesideFile() As Byte()
                Get
                    Return GartaNiaDB.GetByteArray(_CodeBesideFile)
                End Get
            End Property

            Public ReadOnly Property CodeBesidePartialFile() As Byte()
                Get
                    Return GartaNiaDB.GetByteArray(_CodeBesidePartialFile)
                End Get
            End Property
        End Class


        ''' <summary>
        ''' Typed view over the WorkflowVersion_LoadLatestVersion result; identical in shape to the
        ''' other wrappers, kept separate so each procedure has its own FillProperties overload.
        ''' </summary>
        Private Class WorkflowVersionLoadLatestVersion
            Inherits Provider.StoredProcedureWrapperBase

            Private _WorkflowVersionId As Integer
            Private _WorkflowId As Integer
            Private _Version As Integer
            Private _XomlFile As Integer
            Private _Published As Integer
            Private _PublishedFile As Integer
            Private _PublishedFileName As Integer
            Private _RulesFile As Integer
            Private _CodeBesideFile As Integer
            Private _CodeBesidePartialFile As Integer

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Maps column names to positions for this procedure's result; all ten names must be
            ''' present for the lookup to succeed.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _WorkflowVersionId = GartaNiaDB.SQLDataReader.GetOrdinal("WorkflowVersionId")
                _WorkflowId = GartaNiaDB.SQLDataReader.GetOrdinal("WorkflowId")
                _Version = GartaNiaDB.SQLDataReader.GetOrdinal("Version")
                _XomlFile = GartaNiaDB.SQLDataReader.GetOrdinal("XomlFile")
                _Published = GartaNiaDB.SQLDataReader.GetOrdinal("Published")
                _PublishedFile = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedFile")
                _PublishedFileName = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedFileName")
                _RulesFile = GartaNiaDB.SQLDataReader.GetOrdinal("RulesFile")
                _CodeBesideFile = GartaNiaDB.SQLDataReader.GetOrdinal("CodeBesideFile")
                _CodeBesidePartialFile = GartaNiaDB.SQLDataReader.GetOrdinal("CodeBesidePartialFile")
            End Sub

            Public ReadOnly Property WorkflowVersionId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WorkflowVersionId)
                End Get
            End Property

            Public ReadOnly Property WorkflowId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WorkflowId)
                End Get
            End Property

            Public ReadOnly Property Version() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Version)
                End Get
            End Property

            Public ReadOnly Property XomlFile() As Byte()
                Get
                    Return GartaNiaDB.GetByteArray(_XomlFile)
                End Get
            End Property

            Public ReadOnly Property Published() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Published)
                End Get
            End Property

            Public ReadOnly Property PublishedFile() As Byte()
                Get
                    Return GartaNiaDB.GetByteArray(_PublishedFile)
                End Get
            End Property

            Public ReadOnly Property PublishedFileName() As String
                Get
                    Return GartaNiaDB.GetString(_PublishedFileName)
                End Get
            End Property

            Public ReadOnly Property RulesFile() As Byte()
                Get
                    Return GartaNiaDB.GetByteArray(_RulesFile)
                End Get
            End Property

            Public ReadOnly Property CodeBesideFile() As Byte()
                Get
                    Return GartaNiaDB.GetByteArray(_CodeBesideFile)
                End Get
            End Property

            Public ReadOnly Property CodeBesidePartialFile() As Byte()
                Get
                    Return GartaNiaDB.GetByteArray(_CodeBesidePartialFile)
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Typed view over the single-version result of WorkflowVersion_LoadById, with the same ten
        ''' columns as the other wrappers.
        ''' </summary>
        Private Class WorkflowVersionLoadById
            Inherits Provider.StoredProcedureWrapperBase

            Private _WorkflowVersionId As Integer
            Private _WorkflowId As Integer
            Private _Version As Integer
            Private _XomlFile As Integer
            Private _Published As Integer
            Private _PublishedFile As Integer
            Private _PublishedFileName As Integer
            Private _RulesFile As Integer
            Private _CodeBesideFile As Integer
            Private _CodeBesidePartialFile As Integer

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Looks up the ten column positions; the properties below depend on these being set
            ''' before any of them is read.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _WorkflowVersionId = GartaNiaDB.SQLDataReader.GetOrdinal("WorkflowVersionId")
                _WorkflowId = GartaNiaDB.SQLDataReader.GetOrdinal("WorkflowId")
                _Version = GartaNiaDB.SQLDataReader.GetOrdinal("Version")
                _XomlFile = GartaNiaDB.SQLDataReader.GetOrdinal("XomlFile")
                _Published = GartaNiaDB.SQLDataReader.GetOrdinal("Published")
                _PublishedFile = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedFile")
                _PublishedFileName = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedFileName")
                _RulesFile = GartaNiaDB.SQLDataReader.GetOrdinal("RulesFile")
                _CodeBesideFile = GartaNiaDB.SQLDataReader.GetOrdinal("CodeBesideFile")
                _CodeBesidePartialFile = GartaNiaDB.SQLDataReader.GetOrdinal("CodeBesidePartialFile")
            End Sub

            Public ReadOnly Property WorkflowVersionId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WorkflowVersionId)
                End Get
            End Property

            Public ReadOnly Property WorkflowId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WorkflowId)
                End Get
            End Property

            Public ReadOnly Property Version() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Version)
                End Get
            End Property

            Public ReadOnly Property XomlFile() As Byte()
                Get
                    Return GartaNiaDB.GetByteArray(_XomlFile)
                End Get
            End Property

            Public ReadOnly Property Published() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Published)
                End Get
            End Property

            Public ReadOnly Property PublishedFile() As Byte()
                Get
                    Return GartaNiaDB.GetByteArray(_PublishedFile)
                End Get
            End Property

            Public ReadOnly Property PublishedFileName() As String
                Get
                    Return GartaNiaDB.GetString(_PublishedFileName)
                End Get
            End Property

            Public ReadOnly Property RulesFile() As Byte()
                Get
                    Return GartaNiaDB.GetByteArray(_RulesFile)
                End Get
            End Property

            Public ReadOnly Property CodeBesideFile() As Byte()
                Get
                    Return GartaNiaDB.GetByteArray(_CodeBesideFile)
                End Get
            End Property

            Public ReadOnly Property CodeBesidePartialFile() As Byte()
                Get
                    Return GartaNiaDB.GetByteArray(_CodeBesidePartialFile)
                End Get
            End Property


        End Class

        ''' <summary>
        ''' Typed view over the WorkflowVersion_LoadByPublishedFileName result;
        ''' LoadByPublishedFileName passes it to the matching FillProperties overload.
        ''' </summary>
        Private Class WorkflowVersionPublishedFileName
            Inherits Provider.StoredProcedureWrapperBase

            Private _WorkflowVersionId As Integer
            Private _WorkflowId As Integer
            Private _Version As Integer
            Private _XomlFile As Integer
            Private _Published As Integer
            Private _PublishedFile As Integer
            Private _PublishedFileName As Integer
            Private _RulesFile As Integer
            Private _CodeBesideFile As Integer
            Private _CodeBesidePartialFile As Integer

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Resolves the same ten column names as the other wrappers, so all six procedures must
            ''' return columns under these exact names.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _WorkflowVersionId = GartaNiaDB.SQLDataReader.GetOrdinal("WorkflowVersionId")
                _WorkflowId = GartaNiaDB.SQLDataReader.GetOrdinal("WorkflowId")
                _Version = GartaNiaDB.SQLDataReader.GetOrdinal("Version")
                _XomlFile = GartaNiaDB.SQLDataReader.GetOrdinal("XomlFile")
                _Published = GartaNiaDB.SQLDataReader.GetOrdinal("Published")
                _PublishedFile = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedFile")
                _PublishedFileName = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedFileName")
                _RulesFile = GartaNiaDB.SQLDataReader.GetOrdinal("RulesFile")
                _CodeBesideFile = GartaNiaDB.SQLDataReader.GetOrdinal("CodeBesideFile")
                _CodeBesidePartialFile = GartaNiaDB.SQLDataReader.GetOrdinal("CodeBesidePartialFile")
            End Sub

            Public ReadOnly Property WorkflowVersionId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WorkflowVersionId)
                End Get
            End Property

            Public ReadOnly Property WorkflowId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WorkflowId)
                End Get
            End Property

            Public ReadOnly Property Version() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Version)
                End Get
            End Property

            Public ReadOnly Property XomlFile() As Byte()
                Get
                    Return GartaNiaDB.GetByteArray(_XomlFile)
                End Get
            End Property

            Public ReadOnly Property Published() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Published)
                End Get
            End Property

            Public ReadOnly Property PublishedFile() As Byte()
                Get
                    Return GartaNiaDB.GetByteArray(_PublishedFile)
                End Get
            End Property

            Public ReadOnly Property PublishedFileName() As String
                Get
                    Return GartaNiaDB.GetString(_PublishedFileName)
                End Get
            End Property

            Public ReadOnly Property RulesFile() As Byte()
                Get
                    Return GartaNiaDB.GetByteArray(_RulesFile)
                End Get
            End Property

            Public ReadOnly Property CodeBesideFile() As Byte()
                Get
                    Return GartaNiaDB.GetByteArray(_CodeBesideFile)
                End Get
            End Property

            Public ReadOnly Property CodeBesidePartialFile() As Byte()
                Get
                    Return GartaNiaDB.GetByteArray(_CodeBesidePartialFile)
                End Get
            End Property


        End Class
#End Region

    End Class

End Namespace
