' Maps document flows to and from SQL Server through stored procedures. Each read goes through a
' private helper that opens its own connection and returns a reader that closes that connection
' when it is closed. A nested typed wrapper looks up the column positions for that reader, and a
' matching FillProperties overload copies each row into a Model.DocumentFlow, loading related
' actions and documents through further provider calls. Save, Delete, Cancel,
' MarkDocumentVersionsAsApproved and IsRunningOnDocumentOrAttachment each open a connection, run
' one procedure and close the connection in Finally. Save, Cancel and
' IsRunningOnDocumentOrAttachment return the procedure's return value.
Imports SqlClient = Microsoft.Data.SqlClient

Namespace Model.Providers.Database
    ''' <summary>
    ''' No connection or reader is kept between calls: each method builds a fresh connection from
    ''' DatabaseProvider.ConnectionString, so instances hold only the provider reference and the
    ''' cached license.
    ''' </summary>
    Public Class DocumentFlow
        Inherits Model.Providers.DocumentFlow
        ''' <summary>
        ''' The parameter is typed as the database provider, which is what lets the DatabaseProvider
        ''' cast below succeed for instances built here.
        ''' </summary>
        Public Sub New(provider As Database.Provider)
            MyBase.New(provider)
        End Sub
        ''' <summary>
        ''' Casts the base class's Provider to the SQL-backed provider so the methods can reach
        ''' ConnectionString, UserId and CurrentUser, which the general provider type does not offer
        ''' here.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider As Provider
            Get
                Return CType(Provider, Provider)
            End Get
        End Property
        ''' <summary>
        ''' Backing store for the License property below, filled on first access and reused
        ''' afterwards.
        ''' </summary>
        Private _License As Fundamentals.Model.License.License
        Private ReadOnly Property License As Fundamentals.Model.License.License
            Get
                ' The first read fetches the license with the Unknown key type and an empty key
                ' string. Later reads return the same cached object without another lookup.
                If _License Is Nothing Then
                    _License = Fundamentals.Model.License.License.GetLicense(DatabaseProvider, Fundamentals.Model.License.License.TypeCorrectLicenseKey.Unknown, String.Empty)
                End If
                Return _License
            End Get
        End Property

#Region "Load methods"
        ''' <summary>
        ''' Returns a flow built from the first row only, or Nothing when the procedure yields no
        ''' rows. Any further rows are ignored.
        ''' </summary>
        Public Overrides Function LoadById(documentFlowId As Integer) As Model.DocumentFlow
            ' Declared outside the Try so the Finally can see it. It stays Nothing if the helper
            ' or the wrapper constructor throws, which is why the Finally checks it before calling
            ' Close.
            Dim dr As DocumentFlowLoad = Nothing
            Try
                dr = New DocumentFlowLoad(DocumentFlowLoadById_DR(documentFlowId))
                ' With no row, control leaves the Try, the reader is closed in Finally, and the
                ' method falls through to Return Nothing.
                If dr.Read Then
                    Dim ObjectData As New Model.DocumentFlow(DatabaseProvider)
                    Me.FillProperties(ObjectData, dr)
                    Return ObjectData
                End If
            Finally
                ' Closing here also releases the database connection, because the reader was
                ' opened with CommandBehavior.CloseConnection.
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try
            Return Nothing
        End Function
        ''' <summary>
        ''' Same pattern as LoadById, but selects the flow by a notification id. Only the first
        ''' returned row is used; with no rows the result is Nothing.
        ''' </summary>
        Public Overrides Function LoadByNotificationId(notificationId As Integer) As Model.DocumentFlow
            Dim dr As DocumentFlowLoad = Nothing
            Try
                dr = New DocumentFlowLoad(DocumentFlowLoadByNotificationId_DR(notificationId))
                If dr.Read Then
                    Dim ObjectData As New Model.DocumentFlow(DatabaseProvider)
                    Me.FillProperties(ObjectData, dr)
                    Return ObjectData
                End If
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try
            Return Nothing
        End Function
        ''' <summary>
        ''' Hands an open reader to the caller, which then owns it and must close it; otherwise the
        ''' connection stays open.
        ''' </summary>
        Private Function DocumentFlowLoadById_DR(Id As Integer) As SqlClient.SqlDataReader
            Dim conn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlClient.SqlCommand("DocumentFlow_GetById", conn)
            cmd.Parameters.Add("@Id", SqlDbType.Int).Value = Id
            cmd.CommandType = CommandType.StoredProcedure
            ' Open sits outside the Try, so the Catch covers only ExecuteReader. When that call
            ' fails, no reader exists to close the connection, so it is closed here and the
            ' exception is rethrown unchanged.
            conn.Open()
            Try
                ' CommandBehavior.CloseConnection ties the connection's lifetime to the returned
                ' reader: closing the reader closes the connection.
                Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                conn.Close()
                Throw
            End Try
        End Function
        Private Function DocumentFlowLoadByNotificationId_DR(notificationId As Integer) As SqlClient.SqlDataReader
            Dim conn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlClient.SqlCommand("DocumentFlow_LoadByNotificationId", conn)
            cmd.Parameters.Add("@NotificationId", SqlDbType.Int).Value = notificationId
            cmd.CommandType = CommandType.StoredProcedure
            conn.Open()
            Try
                Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                conn.Close()
                Throw
            End Try
        End Function
        ''' <summary>
        ''' Used by the single-row loads. It copies the nine scalar columns and then loads the
        ''' flow's actions. Unlike the other two overloads, it sets no Reference fields.
        ''' </summary>
        Private Sub FillProperties(ObjectData As Model.DocumentFlow, dr As DocumentFlowLoad)
            ObjectData.DocumentFlowId = dr.DocumentFlowId
            ObjectData.DocumentFlowTypeId = dr.DocumentFlowTypeId
            ObjectData.DocumentId = dr.DocumentId
            ObjectData.Comment = dr.Comment
            ObjectData.DueDate = dr.DueDate
            ObjectData.Status = dr.Status
            ObjectData.StartedByUserId = dr.StartedByUserId
            ObjectData.StartedByUserName = dr.StartedByUserName
            ObjectData.Started = dr.Started
            ' Must run after DocumentFlowId is assigned, because the action lookup is keyed on it.
            ' This is one extra load per flow read.
            ObjectData.DocumentFlowActionList = Model.DocumentFlowAction.LoadByDocumentFlowId(Provider, ObjectData.DocumentFlowId, True)
        End Sub
        ''' <summary>
        ''' Used by LoadAll. Besides the scalar columns and actions, it looks up the referenced
        ''' document so each flow in the list carries display data for that document.
        ''' </summary>
        Private Sub FillProperties(ObjectData As Model.DocumentFlow, dr As DocumentFlowLoadAll)
            ObjectData.DocumentFlowId = dr.DocumentFlowId
            ObjectData.DocumentFlowTypeId = dr.DocumentFlowTypeId
            ObjectData.DocumentId = dr.DocumentId
            ObjectData.Comment = dr.Comment
            ObjectData.DueDate = dr.DueDate
            ObjectData.Status = dr.Status
            ObjectData.StartedByUserId = dr.StartedByUserId
            ObjectData.StartedByUserName = dr.StartedByUserName
            ObjectData.Started = dr.Started
            ' One document load per row, so LoadAll issues a document query and an action query
            ' for every flow it returns.
            Dim document = Me.Provider.Document.LoadById(dr.DocumentId, False)
            ' When the document is not found, the Reference properties keep their defaults and
            ' DocumentAttachment is left unset; the flow is still added to the list.
            If document IsNot Nothing Then
                ObjectData.ReferenceTitle = document.Title
                ObjectData.ReferenceNumber = document.Number
                ObjectData.ReferenceImage = document.Image
                ObjectData.ReferenceDocumentIsGrayed = document.ShowIconInGreyTone
                ObjectData.ReferenceLink = document.Link
                ObjectData.ReferenceLinkType = document.LinkType
                ' Stores the loaded document object itself, through the indexed DocumentAttachment
                ' property called with False, alongside the copied fields.
                ObjectData.DocumentAttachment(False) = document
            End If
            ObjectData.DocumentFlowActionList = Model.DocumentFlowAction.LoadByDocumentFlowId(Provider, ObjectData.DocumentFlowId, True)
        End Sub

        ''' <summary>
        ''' Open is inside the Try, so the Finally closes the connection whether Open or
        ''' ExecuteNonQuery fails.
        ''' </summary>
        Public Overrides Sub Delete(documentFlowId As Integer)
            Dim conn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlClient.SqlCommand("DocumentFlow_Delete", conn)
            cmd.Parameters.Add("@DocumentFlowId", SqlDbType.Int).Value = documentFlowId
            cmd.CommandType = CommandType.StoredProcedure
            Try
                conn.Open()
                cmd.ExecuteNonQuery()
            Finally
                conn.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Runs the approval procedure for all work tied to the flow id. Nothing is returned, and
        ''' the connection is closed in Finally as in Delete.
        ''' </summary>
        Public Overrides Sub MarkDocumentVersionsAsApproved(documentFlowId As Integer)
            Dim conn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlClient.SqlCommand("DocumentFlow_MarkDocumentVersionsAsApproved", conn)
            cmd.Parameters.Add("@DocumentFlowId", SqlDbType.Int).Value = documentFlowId
            cmd.CommandType = CommandType.StoredProcedure
            Try
                conn.Open()
                cmd.ExecuteNonQuery()
            Finally
                conn.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Reports the procedure's integer return value as a Boolean: 0 becomes False and any other
        ''' value becomes True, so a return of 1 gives True.
        ''' </summary>
        Public Overrides Function Cancel(documentFlowId As Integer) As Boolean
            Dim conn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlClient.SqlCommand("DocumentFlow_Cancel", conn)
            Try
                cmd.Parameters.Add("@DocumentFlowId", SqlDbType.Int).Value = documentFlowId
                ' The cancel is sent with the provider's current UserId, not a caller-supplied
                ' user.
                cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
                cmd.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                cmd.CommandType = CommandType.StoredProcedure
                conn.Open()
                cmd.ExecuteNonQuery()
                ' The ReturnValue parameter is only filled once ExecuteNonQuery has completed, so
                ' it is read after that call.
                Return CType(cmd.Parameters("@ReturnId").Value, Boolean)
            Finally
                conn.Close()
            End Try
        End Function

        ''' <summary>
        ''' Sends every flow field to a single save procedure and returns the integer the procedure
        ''' returns. If any step throws, the exception propagates and no value is returned.
        ''' </summary>
        Public Overrides Function Save(documentFlow As Model.DocumentFlow) As Integer
            Dim conn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlClient.SqlCommand("DocumentFlow_Save", conn)
            Dim retId As Integer = 0
            Try
                With documentFlow
                    cmd.Parameters.Add("@DocumentFlowId", SqlDbType.Int).Value = .DocumentFlowId
                    cmd.Parameters.Add("@DocumentFlowTypeId", SqlDbType.Int).Value = .DocumentFlowTypeId
                    cmd.Parameters.Add("@DocumentId", SqlDbType.Int).Value = .DocumentId
                    cmd.Parameters.Add("@Comment", SqlDbType.NVarChar, 1000).Value = .Comment
                    ' DateTime.MinValue stands for no due date and is sent as NULL. Any other
                    ' value is sent as is.
                    If Not .DueDate = DateTime.MinValue Then
                        cmd.Parameters.Add("@DueDate", SqlDbType.DateTime).Value = .DueDate
                    Else
                        cmd.Parameters.Add("@DueDate", SqlDbType.DateTime).Value = DBNull.Value
                    End If
                    cmd.Parameters.Add("@Status", SqlDbType.SmallInt).Value = CInt(.Status)
                    ' A StartedByUserId of 0 makes the current provider user the starter. For
                    ' example, a new flow with 0 is saved with the provider's UserId and
                    ' CurrentUser.UserName, while a flow holding 42 keeps 42 and its own stored
                    ' name.
                    If .StartedByUserId = 0 Then
                        cmd.Parameters.Add("@StartedByUserId", SqlDbType.Int).Value = DatabaseProvider.UserId
                        cmd.Parameters.Add("@StartedByUserName", SqlDbType.NVarChar, 255).Value = DatabaseProvider.CurrentUser.UserName
                    Else
                        cmd.Parameters.Add("@StartedByUserId", SqlDbType.Int).Value = .StartedByUserId
                        cmd.Parameters.Add("@StartedByUserName", SqlDbType.NVarChar, 255).Value = .StartedByUserName
                    End If
                    ' A Started value of MinValue is replaced by the current UTC time. A loaded
                    ' flow keeps its original start time when saved again.
                    If .Started = DateTime.MinValue Then
                        cmd.Parameters.Add("@Started", SqlDbType.DateTime).Value = DateTime.UtcNow
                    Else
                        cmd.Parameters.Add("@Started", SqlDbType.DateTime).Value = .Started
                    End If
                    ' Collects the procedure's RETURN value, which becomes the method's result.
                    cmd.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                End With
                cmd.CommandType = CommandType.StoredProcedure
                conn.Open()
                cmd.ExecuteNonQuery()
                ' The conversion to Integer happens inside the Try, after execution; the
                ' connection is closed in Finally before the value is returned.
                retId = CType(cmd.Parameters("@ReturnId").Value, Integer)
            Finally
                conn.Close()
            End Try
            Return retId
        End Function


        ''' <summary>
        ''' Same return-value pattern as Cancel: a nonzero result from the procedure means True and
        ''' 0 means False.
        ''' </summary>
        Public Overrides Function IsRunningOnDocumentOrAttachment(documentId As Integer) As Boolean
            Dim conn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlClient.SqlCommand("DocumentFlow_IsRunningOnDocumentOrAttachment", conn)
            Try
                cmd.Parameters.Add("@DocumentId", SqlDbType.Int).Value = documentId
                cmd.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                cmd.CommandType = CommandType.StoredProcedure
                conn.Open()
                cmd.ExecuteNonQuery()
                Return CType(cmd.Parameters("@ReturnId").Value, Boolean)
            Finally
                conn.Close()
            End Try
        End Function
        ''' <summary>
        ''' Always returns a list, which is empty when no rows match. Each row triggers a document
        ''' lookup and an action lookup inside FillProperties, so the number of queries grows with
        ''' the number of flows.
        ''' </summary>
        Public Overrides Function LoadAll(filterType As Model.DocumentFlow.FilterType, userId As Integer) As GartaNiaObjectList(Of Model.DocumentFlow)
            Dim ObjectList As New GartaNiaObjectList(Of Model.DocumentFlow)
            Dim dr As DocumentFlowLoadAll = Nothing
            Try
                ' The filter is run for the given userId.
                dr = New DocumentFlowLoadAll(DocumentFlowLoadAll_DR(filterType, userId))
                ' Reads every row in order, building and appending one flow per row, until the
                ' reader is exhausted.
                While dr.Read
                    Dim ObjectData As New Model.DocumentFlow(Provider)
                    Me.FillProperties(ObjectData, dr)
                    ObjectList.Add(ObjectData)
                End While
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try
            Return ObjectList
        End Function

        Private Function DocumentFlowLoadAll_DR(filterType As Model.DocumentFlow.FilterType, userId As Integer) As SqlClient.SqlDataReader
            Dim conn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlClient.SqlCommand("DocumentFlow_LoadAll", conn)
            ' The value passes through to the procedure unchecked.
            cmd.Parameters.Add("@FilterType", SqlDbType.Int).Value = filterType
            cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = userId
            cmd.CommandType = CommandType.StoredProcedure
            conn.Open()
            Try
                Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                conn.Close()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Works in two phases. The first reads the flows, each with its own action load. The
        ''' second fetches actions for all of those flows in one call and replaces a flow's list
        ''' wherever the bulk result holds matching actions.
        ''' </summary>
        Public Overrides Function LoadUnsendedNotificationList() As GartaNiaObjectList(Of Model.DocumentFlow)
            Dim ObjectList As New GartaNiaObjectList(Of Model.DocumentFlow)
            ' Uses the wrapper that also exposes the TypeNotification column, which the matching
            ' FillProperties overload copies.
            Dim dr As LoadUnsendedNotification = Nothing
            Try
                dr = New LoadUnsendedNotification(DocumentFlowLoadUnsendedNotificationList_DR())
                While dr.Read
                    Dim ObjectData As New Model.DocumentFlow(Provider)
                    ' Per-row fill: a document lookup plus an action load for each flow, before
                    ' the bulk step below.
                    Me.FillProperties(ObjectData, dr)
                    ObjectList.Add(ObjectData)
                End While
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try

            ' Builds a comma-separated id list for the bulk action load. With no rows, ids stays
            ' String.Empty, and the bulk call below is still made.
            Dim ids As String = String.Empty
            Dim builder As New System.Text.StringBuilder
            If ObjectList IsNot Nothing AndAlso ObjectList.Count > 0 Then
                For Each documentFlow As Model.DocumentFlow In ObjectList
                    If documentFlow IsNot Nothing Then
                        ' Each id is followed by a comma. For flows 5 and 9 the builder holds
                        ' "5,9,".
                        builder.Append(documentFlow.DocumentFlowId.ToString + ",")
                    End If
                Next
                ' Trim strips the trailing comma, so "5,9," becomes "5,9".
                ids = builder.ToString.Trim(",".ToCharArray)
            End If
            ' One bulk request for the actions of all listed flows, instead of one request per
            ' flow.
            Dim documentFlowList = Me.Provider.DocumentFlowAction.LoadByListDocumentFlowIds(ids)
            ' Skips the matching step when either list is empty. The flows then keep the action
            ' lists that FillProperties loaded.
            If ObjectList IsNot Nothing AndAlso ObjectList.Count > 0 AndAlso documentFlowList IsNot Nothing AndAlso documentFlowList.Count > 0 Then
                For Each documentFlow As Model.DocumentFlow In ObjectList
                    If documentFlow IsNot Nothing Then
                        ' Picks the bulk actions whose DocumentFlowId equals this flow's id. This
                        ' is a full scan of the bulk list for each flow.
                        Dim actions = documentFlowList.Where(Function(dfa) dfa.DocumentFlowId = documentFlow.DocumentFlowId).ToArray
                        ' The list is replaced only when at least one action matched. A flow with
                        ' no match keeps the list it got from FillProperties.
                        If actions IsNot Nothing AndAlso actions.Length > 0 Then
                            ' Copies the matches into a new list object, so the flows do not share
                            ' a list.
                            Dim list As New GartaNiaObjectList(Of Model.DocumentFlowAction)
                            list.AddRange(actions)
                            documentFlow.DocumentFlowActionList = list
                        End If
                    End If
                Next
            End If
            Return ObjectList
        End Function
        ''' <summary>
        ''' Used by LoadUnsendedNotificationList. It matches the LoadAll overload but also copies
        ''' TypeNotification and does not set DocumentAttachment.
        ''' </summary>
        Private Sub FillProperties(ObjectData As Model.DocumentFlow, dr As LoadUnsendedNotification)
            ObjectData.DocumentFlowId = dr.DocumentFlowId
            ObjectData.DocumentFlowTypeId = dr.DocumentFlowTypeId
            ObjectData.DocumentId = dr.DocumentId
            ObjectData.Comment = dr.Comment
            ObjectData.DueDate = dr.DueDate
            ObjectData.Status = dr.Status
            ObjectData.StartedByUserId = dr.StartedByUserId
            ObjectData.StartedByUserName = dr.StartedByUserName
            ObjectData.Started = dr.Started
            ObjectData.TypeNotification = dr.TypeNotification
            ' As in the LoadAll overload, a missing document leaves the Reference properties at
            ' their defaults.
            Dim document = Me.Provider.Document.LoadById(dr.DocumentId, False)
            If document IsNot Nothing Then
                ObjectData.ReferenceTitle = document.Title
                ObjectData.ReferenceNumber = document.Number
                ObjectData.ReferenceImage = document.Image
                ObjectData.ReferenceDocumentIsGrayed = document.ShowIconInGreyTone
                ObjectData.ReferenceLink = document.Link
                ObjectData.ReferenceLinkType = document.LinkType
            End If
            ' This per-row action list may be replaced afterwards by the bulk result in
            ' LoadUnsendedNotificationList.
            ObjectData.DocumentFlowActionList = Model.DocumentFlowAction.LoadByDocumentFlowId(Provider, ObjectData.DocumentFlowId, True)
        End Sub

        ''' <summary>
        ''' Takes no parameters, so which flows count as having unsent notifications is decided
        ''' entirely by the procedure. Opening and closing follow the same rules as the other reader
        ''' helpers.
        ''' </summary>
        Private Function DocumentFlowLoadUnsendedNotificationList_DR() As SqlClient.SqlDataReader
            Dim conn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlClient.SqlCommand("DocumentFlow_LoadUnsendedNotification", conn)
            cmd.CommandType = CommandType.StoredProcedure
            conn.Open()
            Try
                Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                conn.Close()
                Throw
            End Try
        End Function
#End Region

        ''' <summary>
        ''' Typed view over the reader used by the single-flow loads. It passes the reader to the
        ''' base wrapper and reads each column by its stored position.
        ''' </summary>
        Private Class DocumentFlowLoad
            Inherits Provider.StoredProcedureWrapperBase
            Public Sub New(ByVal dataReader As SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub
            ''' <summary>
            ''' Looks up each column's position by name and stores it in the matching field, so the
            ''' property getters read by index. Each named column must be present in the procedure's
            ''' result set.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _DocumentFlowId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentFlowId")
                _DocumentFlowTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentFlowTypeId")
                _DocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentId")
                _Comment = GartaNiaDB.SQLDataReader.GetOrdinal("Comment")
                _DueDate = GartaNiaDB.SQLDataReader.GetOrdinal("DueDate")
                _Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
                _StartedByUserId = GartaNiaDB.SQLDataReader.GetOrdinal("StartedByUserId")
                _StartedByUserName = GartaNiaDB.SQLDataReader.GetOrdinal("StartedByUserName")
                _Started = GartaNiaDB.SQLDataReader.GetOrdinal("Started")
            End Sub
            ''' <summary>
            ''' Like every underscore field in these wrappers, this holds a column position rather
            ''' than the column's value, which is why all of them are Int32.
            ''' </summary>
            Private _DocumentFlowId As Int32
            Public ReadOnly Property DocumentFlowId() As Int32
                Get
                    Return GartaNiaDB.GetInteger(_DocumentFlowId)
                End Get
            End Property
            Private _DocumentFlowTypeId As Int32
            Public ReadOnly Property DocumentFlowTypeId() As Int32
                Get
                    Return GartaNiaDB.GetInteger(_DocumentFlowTypeId)
                End Get
            End Property
            Private _DocumentId As Int32
            Public ReadOnly Property DocumentId() As Int32
                Get
                    Return GartaNiaDB.GetInteger(_DocumentId)
                End Get
            End Property
            ''' <summary>
            ''' Holds the position of the Comment column. The text itself is read through GetString
            ''' at that position.
            ''' </summary>
            Private _Comment As Int32
            Public ReadOnly Property Comment() As String
                Get
                    Return GartaNiaDB.GetString(_Comment)
                End Get
            End Property
            ''' <summary>
            ''' Position of DueDate. Save treats DateTime.MinValue as no due date, which a caller
            ''' should keep in mind when reading this value.
            ''' </summary>
            Private _DueDate As Int32
            Public ReadOnly Property DueDate() As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_DueDate)
                End Get
            End Property
            ''' <summary>
            ''' The integer column value is returned as DocumentFlowStatus through implicit
            ''' conversion, so the stored numbers must match that enum's values.
            ''' </summary>
            Private _Status As Int32
            Public ReadOnly Property Status() As Fundamentals.Enums.DocumentFlowStatus
                Get
                    Return GartaNiaDB.GetInteger(_Status)
                End Get
            End Property
            Private _StartedByUserId As Int32
            Public ReadOnly Property StartedByUserId() As Int32
                Get
                    Return GartaNiaDB.GetInteger(_StartedByUserId)
                End Get
            End Property
            Private _StartedByUserName As Int32
            Public ReadOnly Property StartedByUserName() As String
                Get
                    Return GartaNiaDB.GetString(_StartedByUserName)
                End Get
            End Property
            Private _Started As Int32
            Public ReadOnly Property Started() As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_Started)
                End Get
            End Property
        End Class
        ''' <summary>
        ''' Reads the same nine columns as DocumentFlowLoad. A separate type lets LoadAll select the
        ''' FillProperties overload that also loads the referenced document.
        ''' </summary>
        Private Class DocumentFlowLoadAll
            Inherits Provider.StoredProcedureWrapperBase
            Public Sub New(ByVal dataReader As SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub
            ''' <summary>
            ''' Same column lookups as DocumentFlowLoad.GetOrdinal; the DocumentFlow_LoadAll result
            ''' set must return these column names.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _DocumentFlowId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentFlowId")
                _DocumentFlowTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentFlowTypeId")
                _DocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentId")
                _Comment = GartaNiaDB.SQLDataReader.GetOrdinal("Comment")
                _DueDate = GartaNiaDB.SQLDataReader.GetOrdinal("DueDate")
                _Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
                _StartedByUserId = GartaNiaDB.SQLDataReader.GetOrdinal("StartedByUserId")
                _StartedByUserName = GartaNiaDB.SQLDataReader.GetOrdinal("StartedByUserName")
                _Started = GartaNiaDB.SQLDataReader.GetOrdinal("Started")
            End Sub
            Private _DocumentFlowId As Int32
            Public ReadOnly Property DocumentFlowId() As Int32
                Get
                    Return GartaNiaDB.GetInteger(_DocumentFlowId)
                End Get
            End Property
            Private _DocumentFlowTypeId As Int32
            Public ReadOnly Property DocumentFlowTypeId() As Int32
                Get
                    Return GartaNiaDB.GetInteger(_DocumentFlowTypeId)
                End Get
            End Property
            Private _DocumentId As Int32
            Public ReadOnly Property DocumentId() As Int32
                Get
                    Return GartaNiaDB.GetInteger(_DocumentId)
                End Get
            End Property
            Private _Comment As Int32
            Public ReadOnly Property Comment() As String
                Get
                    Return GartaNiaDB.GetString(_Comment)
                End Get
            End Property
            Private _DueDate As Int32
            Public ReadOnly Property DueDate() As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_DueDate)
                End Get
            End Property
            ''' <summary>
            ''' The status integer is turned into the DocumentFlowStatus enum the same way as in
            ''' DocumentFlowLoad.
            ''' </summary>
            Private _Status As Int32
            Public ReadOnly Property Status() As Fundamentals.Enums.DocumentFlowStatus
                Get
                    Return GartaNiaDB.GetInteger(_Status)
                End Get
            End Property
            Private _StartedByUserId As Int32
            Public ReadOnly Property StartedByUserId() As Int32
                Get
                    Return GartaNiaDB.GetInteger(_StartedByUserId)
                End Get
            End Property
            Private _StartedByUserName As Int32
            Public ReadOnly Property StartedByUserName() As String
                Get
                    Return GartaNiaDB.GetString(_StartedByUserName)
                End Get
            End Property
            Private _Started As Int32
            Public ReadOnly Property Started() As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_Started)
                End Get
            End Property
        End Class
        ''' <summary>
        ''' Wrapper for the unsent-notification result set. It expects a TypeNotification column in
        ''' addition to the nine flow columns.
        ''' </summary>
        Private Class LoadUnsendedNotification
            Inherits Provider.StoredProcedureWrapperBase
            Public Sub New(ByVal dataReader As SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub
            Protected Overrides Sub GetOrdinal()
                _DocumentFlowId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentFlowId")
                _DocumentFlowTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentFlowTypeId")
                _DocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentId")
                _Comment = GartaNiaDB.SQLDataReader.GetOrdinal("Comment")
                _DueDate = GartaNiaDB.SQLDataReader.GetOrdinal("DueDate")
                _Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
                _StartedByUserId = GartaNiaDB.SQLDataReader.GetOrdinal("StartedByUserId")
                _StartedByUserName = GartaNiaDB.SQLDataReader.GetOrdinal("StartedByUserName")
                _Started = GartaNiaDB.SQLDataReader.GetOrdinal("Started")
                ' The one column this wrapper adds over the other two; its lookup depends on
                ' DocumentFlow_LoadUnsendedNotification returning a column with this name.
                _TypeNotification = GartaNiaDB.SQLDataReader.GetOrdinal("TypeNotification")
            End Sub
            Private _DocumentFlowId As Int32
            Public ReadOnly Property DocumentFlowId() As Int32
                Get
                    Return GartaNiaDB.GetInteger(_DocumentFlowId)
                End Get
            End Property
            Private _DocumentFlowTypeId As Int32
            Public ReadOnly Property DocumentFlowTypeId() As Int32
                Get
                    Return GartaNiaDB.GetInteger(_DocumentFlowTypeId)
                End Get
            End Property
            Private _DocumentId As Int32
            Public ReadOnly Property DocumentId() As Int32
                Get
                    Return GartaNiaDB.GetInteger(_DocumentId)
                End Get
            End Property
            Private _Comment As Int32
            Public ReadOnly Property Comment() As String
                Get
                    Return GartaNiaDB.GetString(_Comment)
                End Get
            End Property
            Private _DueDate As Int32
            Public ReadOnly Property DueDate() As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_DueDate)
                End Get
            End Property
            Private _Status As Int32
            Public ReadOnly Property Status() As Fundamentals.Enums.DocumentFlowStatus
                Get
                    Return GartaNiaDB.GetInteger(_Status)
                End Get
            End Property
            Private _StartedByUserId As Int32
            Public ReadOnly Property StartedByUserId() As Int32
                Get
                    Return GartaNiaDB.GetInteger(_StartedByUserId)
                End Get
            End Property
            Private _StartedByUserName As Int32
            Public ReadOnly Property StartedByUserName() As String
                Get
                    Return GartaNiaDB.GetString(_StartedByUserName)
                End Get
            End Property
            Private _Started As Int32
            Public ReadOnly Property Started() As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_Started)
                End Get
            End Property
            ''' <summary>
            ''' Position of TypeNotification. Its integer value is exposed as
            ''' DocumentFlowTypeNotification through implicit conversion, so stored values must
            ''' match that enum.
            ''' </summary>
            Private _TypeNotification As Int32
            Public ReadOnly Property TypeNotification() As Fundamentals.Enums.DocumentFlowTypeNotification
                Get
                    Return GartaNiaDB.GetInteger(_TypeNotification)
                End Get
            End Property
        End Class
    End Class
End Namespace
