' Reads and writes shortcut records in SQL Server through stored procedures, implementing the base
' shortcut provider's operations for the database-backed provider. Every call builds its own
' SqlConnection from the provider's connection string and sends only integer parameters. Write and
' lookup calls run ExecuteNonQuery inside a Try/Finally that closes the connection, then read the
' procedure's return value. Load calls get an open reader from a private _DR helper and wrap it in
' a nested reader class. They copy each row into a new Model.Shortcut.Shortcut through a
' FillProperties overload and close the wrapper in a Finally. Because of the Imports, SqlClient
' here means Microsoft.Data.SqlClient.
Imports Microsoft.Data

Namespace Model.Providers.Database.Shortcut
    ''' <summary>
    ''' Database implementation of the shortcut provider; it holds no state of its own beyond what
    ''' the base class keeps from the constructor.
    ''' </summary>
    Public Class Shortcut
        Inherits Providers.Shortcut.Shortcut

        ''' <summary>
        ''' Hands the provider to the base class, which exposes it through the inherited Provider
        ''' property that DatabaseProvider casts back.
        ''' </summary>
        Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Casts the inherited Provider to the Provider type resolved in this namespace, which
        ''' gives access to ConnectionString and UserId; CType throws InvalidCastException if the
        ''' base holds a provider of another type.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider() As Provider
            Get
                Return CType(Provider, Provider)
            End Get
        End Property

        ''' <summary>
        ''' Removes one shortcut by id through ShortCut_DeleteById, also passing the current
        ''' provider's UserId to the procedure.
        ''' </summary>
        Public Overrides Sub Delete(ShortCutId As Integer)
            Dim connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlClient.SqlCommand("ShortCut_DeleteById", connection)
            cmd.Parameters.Add("@ShortCutId", SqlDbType.Int).Value = ShortCutId
            cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
            cmd.CommandType = CommandType.StoredProcedure
            ' The connection is opened before the Try, so an Open failure propagates without
            ' reaching Close; once open, the Finally closes it whether or not the procedure
            ' throws.
            connection.Open()
            Try
                cmd.ExecuteNonQuery()
            Finally
                connection.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Sends all of the shortcut's location fields plus the current UserId to ShortCut_Save and
        ''' returns the integer the procedure returns.
        ''' </summary>
        Public Overrides Function Save(ShortCut As Model.Shortcut.Shortcut) As Integer
            Dim connection = New SqlClient.SqlConnection(Me.DatabaseProvider.ConnectionString)
            Dim cmd = New SqlClient.SqlCommand("ShortCut_Save", connection)
            cmd.Parameters.Add("@ShortCutId", SqlDbType.Int).Value = ShortCut.ShortCutId
            cmd.Parameters.Add("@TableId", SqlDbType.Int).Value = ShortCut.TableId
            cmd.Parameters.Add("@RecordId", SqlDbType.Int).Value = ShortCut.RecordId
            cmd.Parameters.Add("@NodeType", SqlDbType.Int).Value = ShortCut.NodeType
            cmd.Parameters.Add("@NodeId", SqlDbType.Int).Value = ShortCut.NodeId
            ' Type is converted with CInt so the enum goes to the server as its underlying
            ' integer, matching SqlDbType.Int.
            cmd.Parameters.Add("@Type", SqlDbType.Int).Value = CInt(ShortCut.Type)
            cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
            ' A ReturnValue parameter captures the procedure's RETURN value; it is not sent as
            ' input and is only filled in after the command has executed.
            cmd.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            cmd.CommandType = CommandType.StoredProcedure
            connection.Open()
            Try
                cmd.ExecuteNonQuery()
            Finally
                connection.Close()
            End Try
            ' Reading the parameter after Close is fine because ExecuteNonQuery has already copied
            ' the return value into the parameter; if the procedure threw, this line is never
            ' reached.
            Return CInt(cmd.Parameters("@ReturnId").Value)
        End Function

        Public Overrides Function SaveMultiple(destNodeType As Enums.NodeType, destNodeId As Integer, tableId As Enums.TableId, recordIdList As String, ByRef notCreatedRecordIdList As String) As Model.Shortcut.Shortcut.ResultCretingShortcuts
            Throw New NotImplementedException("SaveMultiple is not implemented in database provider")
        End Function

        ''' <summary>
        ''' Convenience overload that unpacks the shortcut and forwards to the four-argument Exists;
        ''' the argument order there is nodeId, nodeType, recordId, tableId, not the order the
        ''' parameters are added.
        ''' </summary>
        Public Overrides Function Exists(shortCut As Model.Shortcut.Shortcut) As Boolean
            Return Me.Exists(shortCut.NodeId, shortCut.NodeType, shortCut.RecordId, shortCut.TableId)
        End Function

        ''' <summary>
        ''' Asks ShortCut_Exists whether a shortcut already links this node to this record, judged
        ''' only by table, record, node type and node id; UserId is not sent here.
        ''' </summary>
        Public Overrides Function Exists(nodeId As Integer, nodeType As Enums.NodeType, recordId As Integer, tableId As Enums.TableId) As Boolean
            Dim connection = New SqlClient.SqlConnection(Me.DatabaseProvider.ConnectionString)
            Dim cmd = New SqlClient.SqlCommand("ShortCut_Exists", connection)
            cmd.Parameters.Add("@TableId", SqlDbType.Int).Value = tableId
            cmd.Parameters.Add("@RecordId", SqlDbType.Int).Value = recordId
            cmd.Parameters.Add("@NodeType", SqlDbType.Int).Value = nodeType
            cmd.Parameters.Add("@NodeId", SqlDbType.Int).Value = nodeId
            cmd.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            cmd.CommandType = CommandType.StoredProcedure
            connection.Open()
            Try
                cmd.ExecuteNonQuery()
            Finally
                connection.Close()
            End Try
            ' CBool turns the procedure's integer return into a Boolean: a return of 0 gives False
            ' and any non-zero value, for example 1, gives True.
            Return CBool(cmd.Parameters("@ReturnId").Value)
        End Function

        ''' <summary>
        ''' Loads one shortcut by id; only the first row of the result is used, and if there is no
        ''' row the function returns Nothing.
        ''' </summary>
        Public Overrides Function LoadById(id As Integer) As Model.Shortcut.Shortcut
            Dim objectData As Model.Shortcut.Shortcut
            Dim dr As ShortcutLoadById
            Try
                ' If ShortcutLoadById_DR throws, dr stays Nothing and the Finally skips Close;
                ' that helper has already closed its own connection in that case.
                dr = New ShortcutLoadById(Me.ShortcutLoadById_DR(id))
                ' The colon keeps both statements inside the single-line If, so the object is
                ' created and filled only when Read returns True; otherwise objectData stays
                ' Nothing.
                If (dr.Read()) Then objectData = New Model.Shortcut.Shortcut(Me.DatabaseProvider) : Me.FillProperties(objectData, dr)
            Finally
                ' Closes the wrapper only if it was constructed, which releases the reader and,
                ' through CommandBehavior.CloseConnection, its connection.
                If (dr Is Nothing) Then Else dr.Close()
            End Try
            Return objectData
        End Function

        ''' <summary>
        ''' Copies the six integer columns of the current row into the model object; this overload
        ''' is chosen because dr is typed as ShortcutLoadById, and the other FillProperties
        ''' overloads do the same for their own wrapper types.
        ''' </summary>
        Private Sub FillProperties(objectData As Model.Shortcut.Shortcut, dr As ShortcutLoadById)
            With dr
                objectData.ShortCutId = .ShortCutId
                objectData.RecordId = .RecordId
                objectData.NodeId = .NodeId
                objectData.NodeType = .NodeType
                objectData.TableId = .TableId
                objectData.Type = .Type
            End With
        End Sub

        ''' <summary>
        ''' Opens a connection and returns a live reader over ShortCut_SelectById; the caller owns
        ''' the reader and must close it to release the connection.
        ''' </summary>
        Private Function ShortcutLoadById_DR(id As Integer) As SqlClient.SqlDataReader
            Dim connection As SqlClient.SqlConnection = New SqlClient.SqlConnection(Me.DatabaseProvider.ConnectionString)
            Dim cmd As New SqlClient.SqlCommand("ShortCut_SelectById", connection)
            cmd.CommandType = CommandType.StoredProcedure

            cmd.Parameters.Add("ShortCutId", SqlDbType.Int).Value = id

            connection.Open()
            Try
                ' CloseConnection ties the connection's lifetime to the returned reader, so the
                ' connection stays open while the caller reads rows and closes when the reader
                ' does.
                Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                connection.Close()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Loads the shortcut identified by a node id, node type and parent id; like LoadById it
        ''' keeps only the first row and returns Nothing when none is found.
        ''' </summary>
        Public Overrides Function LoadByNode(id As Integer, nodeType As Enums.NodeType, parentId As Integer) As Model.Shortcut.Shortcut
            Dim objectData As Model.Shortcut.Shortcut
            Dim dr As ShortcutLoadByNode
            Try
                ' dr stays Nothing if the helper throws, which is why the Finally tests it before
                ' calling Close.
                dr = New ShortcutLoadByNode(Me.ShortcutLoadByNode_DR(id, nodeType, parentId))
                If (dr.Read()) Then objectData = New Model.Shortcut.Shortcut(Me.DatabaseProvider) : Me.FillProperties(objectData, dr)
            Finally
                If (dr Is Nothing) Then Else dr.Close()
            End Try
            Return objectData
        End Function

        ''' <summary>
        ''' Same column-to-property copy as the other overloads, selected by the ShortcutLoadByNode
        ''' wrapper type.
        ''' </summary>
        Private Sub FillProperties(objectData As Model.Shortcut.Shortcut, dr As ShortcutLoadByNode)
            With dr
                objectData.ShortCutId = .ShortCutId
                objectData.RecordId = .RecordId
                objectData.NodeId = .NodeId
                objectData.NodeType = .NodeType
                objectData.TableId = .TableId
                objectData.Type = .Type
            End With
        End Sub

        ''' <summary>
        ''' Opens a connection and returns a reader over ShortCut_SelectByNode; closing the reader
        ''' closes the connection.
        ''' </summary>
        Private Function ShortcutLoadByNode_DR(id As Integer, nodeType As Enums.NodeType, parentId As Integer) As SqlClient.SqlDataReader
            Dim connection As SqlClient.SqlConnection = New SqlClient.SqlConnection(Me.DatabaseProvider.ConnectionString)
            Dim cmd As New SqlClient.SqlCommand("ShortCut_SelectByNode", connection)
            cmd.Parameters.Add("@id", SqlDbType.Int).Value = id
            ' The node type is not sent as its raw enum value: it is first passed through
            ' Enums.Convert.NodeTypeToTableId, so @nodeType receives whatever table id that
            ' conversion produces.
            cmd.Parameters.Add("@nodeType", SqlDbType.Int).Value = Enums.Convert.NodeTypeToTableId(nodeType, True)
            cmd.Parameters.Add("@parentId", SqlDbType.Int).Value = parentId
            cmd.CommandType = CommandType.StoredProcedure

            connection.Open()
            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Returns every shortcut stored under the given table and record as a list; with no
        ''' matching rows the list is empty, not Nothing.
        ''' </summary>
        Public Overrides Function LoadByParent(tableId As Enums.TableId, recordId As Integer) As GartaNiaObjectList(Of Model.Shortcut.Shortcut)
            Dim objectDataList As New GartaNiaObjectList(Of Model.Shortcut.Shortcut)
            Dim objectData As Model.Shortcut.Shortcut
            Dim dr As ShortcutLoadByParent
            Try
                dr = New ShortcutLoadByParent(Me.ShortcutLoadByParent_DR(tableId, recordId))
                ' Each row gets its own new Shortcut bound to this provider, so the list items
                ' share no state with each other.
                While (dr.Read())
                    objectData = New Model.Shortcut.Shortcut(Me.DatabaseProvider)
                    Me.FillProperties(objectData, dr)
                    objectDataList.Add(objectData)
                End While
            Finally
                ' The reader is closed even if filling a row throws part way, in which case the
                ' partly built list is not returned.
                If (dr Is Nothing) Then Else dr.Close()
            End Try
            Return objectDataList
        End Function

        ''' <summary>
        ''' Column copy for rows read through the ShortcutLoadByParent wrapper.
        ''' </summary>
        Private Sub FillProperties(objectData As Model.Shortcut.Shortcut, dr As ShortcutLoadByParent)
            With dr
                objectData.ShortCutId = .ShortCutId
                objectData.RecordId = .RecordId
                objectData.NodeId = .NodeId
                objectData.NodeType = .NodeType
                objectData.TableId = .TableId
                objectData.Type = .Type
            End With
        End Sub

        ''' <summary>
        ''' Returns a reader over ShortCut_SelectByParentId filtered by record id and table id; the
        ''' enum tableId is assigned directly to an Int parameter.
        ''' </summary>
        Private Function ShortcutLoadByParent_DR(tableId As Enums.TableId, recordId As Integer) As SqlClient.SqlDataReader
            Dim connection As SqlClient.SqlConnection = New SqlClient.SqlConnection(Me.DatabaseProvider.ConnectionString)
            Dim cmd As New SqlClient.SqlCommand("ShortCut_SelectByParentId", connection)
            cmd.CommandType = CommandType.StoredProcedure

            cmd.Parameters.Add("RecordId", SqlDbType.Int).Value = recordId
            cmd.Parameters.Add("TableId", SqlDbType.Int).Value = tableId

            connection.Open()
            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Reads every row from ShortCut_SelectAll into a list; an empty result gives an empty
        ''' list.
        ''' </summary>
        Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.Shortcut.Shortcut)
            Dim objectDataList As New GartaNiaObjectList(Of Model.Shortcut.Shortcut)
            Dim objectData As Model.Shortcut.Shortcut
            Dim dr As ShortcutLoadAll
            Try
                dr = New ShortcutLoadAll(Me.ShortcutLoadAll_DR())
                While (dr.Read())
                    objectData = New Model.Shortcut.Shortcut(Me.DatabaseProvider)
                    Me.FillProperties(objectData, dr)
                    objectDataList.Add(objectData)
                End While
            Finally
                If (dr Is Nothing) Then Else dr.Close()
            End Try
            Return objectDataList
        End Function

        ''' <summary>
        ''' Column copy for rows read through the ShortcutLoadAll wrapper.
        ''' </summary>
        Private Sub FillProperties(objectData As Model.Shortcut.Shortcut, dr As ShortcutLoadAll)
            With dr
                objectData.ShortCutId = .ShortCutId
                objectData.RecordId = .RecordId
                objectData.NodeId = .NodeId
                objectData.NodeType = .NodeType
                objectData.TableId = .TableId
                objectData.Type = .Type
            End With
        End Sub

        ''' <summary>
        ''' Takes no parameters; the connection closes when the returned reader is closed.
        ''' </summary>
        Private Function ShortcutLoadAll_DR() As SqlClient.SqlDataReader
            Dim connection As SqlClient.SqlConnection = New SqlClient.SqlConnection(Me.DatabaseProvider.ConnectionString)
            Dim cmd As New SqlClient.SqlCommand("ShortCut_SelectAll", connection)
            cmd.CommandType = CommandType.StoredProcedure

            connection.Open()
            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Moves a shortcut to another node through ShortCut_Move, then records the destination in
        ''' the most-recently-used list.
        ''' </summary>
        Public Overrides Sub Move(shortCutId As Integer, moveToId As Integer, moveToNodeType As Enums.NodeType)
            Dim connection As New SqlClient.SqlConnection(Me.DatabaseProvider.ConnectionString)
            Dim cmd As New SqlClient.SqlCommand("ShortCut_Move", connection)
            With cmd.Parameters
                cmd.Parameters.Add("@ShortCutId", SqlDbType.Int).Value = shortCutId
                cmd.Parameters.Add("@Move2Id", SqlDbType.Int).Value = moveToId
                ' The destination node type is sent as its underlying integer here, unlike
                ' LoadByNode, which converts its node type through NodeTypeToTableId.
                cmd.Parameters.Add("@Move2NodeType", SqlDbType.Int).Value = CInt(moveToNodeType)
                cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
            End With
            cmd.CommandType = CommandType.StoredProcedure
            connection.Open()
            Try
                cmd.ExecuteNonQuery()
            Finally
                connection.Close()
            End Try

            ' Runs only after the procedure has succeeded, since an exception from ExecuteNonQuery
            ' propagates through the Finally and skips this call; the log receives the destination
            ' type and id, not the shortcut id.
            Model.UsageLists.MostRecentlyUsedBaseItem.LogMoveUsage(DatabaseProvider, moveToNodeType, moveToId)
        End Sub

        ''' <summary>
        ''' Looks up the id of the shortcut that links the given node to the given record and
        ''' returns the procedure's integer return value.
        ''' </summary>
        Public Overrides Function LoadShortCutId(nodeId As Integer, nodeType As Enums.NodeType, recordId As Integer, tableId As Enums.TableId) As Integer
            Dim connection = New SqlClient.SqlConnection(Me.DatabaseProvider.ConnectionString)
            Dim cmd = New SqlClient.SqlCommand("ShortCut_LoadShortCutId", connection)
            cmd.Parameters.Add("@nodeId", SqlDbType.Int).Value = nodeId
            ' Both enums are sent as their underlying integers with CInt.
            cmd.Parameters.Add("@nodeType", SqlDbType.Int).Value = CInt(nodeType)
            cmd.Parameters.Add("@tableId", SqlDbType.Int).Value = CInt(tableId)
            cmd.Parameters.Add("@recordId", SqlDbType.Int).Value = recordId

            cmd.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            cmd.CommandType = CommandType.StoredProcedure
            connection.Open()
            Try
                cmd.ExecuteNonQuery()
            Finally
                connection.Close()
            End Try
            ' The value is whatever RETURN the procedure issued, read after the connection has
            ' been closed.
            Return CInt(cmd.Parameters("@ReturnId").Value)
        End Function

        Public Overrides Sub DeleteByNodeList(nodeList As GartaNiaObjectList(Of Model.Nodes.NodeBase))
            Throw New NotImplementedException("DeleteByNodeList is not implemented in database provider")
        End Sub

        ''' <summary>
        ''' Loads all shortcuts under a parent node identified by id and node type, as a possibly
        ''' empty list.
        ''' </summary>
        Public Overrides Function LoadAllByParent(nodeId As Integer, nodeType As Enums.NodeType) As GartaNiaObjectList(Of Model.Shortcut.Shortcut)
            Dim objectDataList As New GartaNiaObjectList(Of Model.Shortcut.Shortcut)
            Dim objectData As Model.Shortcut.Shortcut
            Dim dr As Shortcut_LoadAllByParent
            Try
                dr = New Shortcut_LoadAllByParent(Me.Shortcut_LoadAllByParent_DR(nodeId, nodeType))
                While (dr.Read())
                    objectData = New Model.Shortcut.Shortcut(Me.DatabaseProvider)
                    ' Resolves to the FillProperties overload that takes Shortcut_LoadAllByParent.
                    Me.FillProperties(objectData, dr)
                    objectDataList.Add(objectData)
                End While
            Finally
                If (dr Is Nothing) Then Else dr.Close()
            End Try
            Return objectDataList
        End Function

        ''' <summary>
        ''' Column copy for rows read through the Shortcut_LoadAllByParent wrapper.
        ''' </summary>
        Private Sub FillProperties(objectData As Model.Shortcut.Shortcut, dr As Shortcut_LoadAllByParent)
            With dr
                objectData.ShortCutId = .ShortCutId
                objectData.RecordId = .RecordId
                objectData.NodeId = .NodeId
                objectData.NodeType = .NodeType
                objectData.TableId = .TableId
                objectData.Type = .Type
            End With
        End Sub

        Private Function Shortcut_LoadAllByParent_DR(nodeId As Integer, nodeType As Enums.NodeType) As SqlClient.SqlDataReader
            Dim connection As SqlClient.SqlConnection = New SqlClient.SqlConnection(Me.DatabaseProvider.ConnectionString)
            Dim cmd As New SqlClient.SqlCommand("ShortCut_LoadShortCutsByParent", connection)
            cmd.CommandType = CommandType.StoredProcedure

            cmd.Parameters.Add("@parentId", SqlDbType.Int).Value = nodeId
            cmd.Parameters.Add("@parentType", SqlDbType.Int).Value = CInt(nodeType)

            connection.Open()
            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Typed view of a ShortCut_SelectById row; it stores column positions and reads the
        ''' current row's values by position through GartaNiaDB.
        ''' </summary>
        Private Class ShortcutLoadById
            Inherits Provider.StoredProcedureWrapperBase

            Private _ShortCutId As Integer
            Private _NodeId As Integer
            Private _NodeType As Integer
            Private _TableId As Integer
            Private _RecordId As Integer
            Private _Type As Integer

            ''' <summary>
            ''' Passes the reader to the base wrapper, which owns it from here on.
            ''' </summary>
            Public Sub New(dataReader As SqlClient.SqlDataReader)
                MyBase.new(dataReader)
            End Sub

            ''' <summary>
            ''' Overrides the base hook to cache the position of each expected column by name, so
            ''' each property getter can read by index rather than look up the name on every access.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _ShortCutId = GartaNiaDB.SQLDataReader.GetOrdinal("ShortCutId")
                _NodeId = GartaNiaDB.SQLDataReader.GetOrdinal("NodeId")
                _NodeType = GartaNiaDB.SQLDataReader.GetOrdinal("NodeType")
                _TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
                _RecordId = GartaNiaDB.SQLDataReader.GetOrdinal("RecordId")
                _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
            End Sub

            ''' <summary>
            ''' Reads the ShortCutId column of the current row at the cached position; the other
            ''' properties follow the same pattern for their own columns.
            ''' </summary>
            Public ReadOnly Property ShortCutId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ShortCutId)
                End Get
            End Property

            Public ReadOnly Property NodeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_NodeId)
                End Get
            End Property

            Public ReadOnly Property NodeType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_NodeType)
                End Get
            End Property

            Public ReadOnly Property TableId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_TableId)
                End Get
            End Property

            Public ReadOnly Property RecordId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_RecordId)
                End Get
            End Property

            Public ReadOnly Property Type As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Type)
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Typed view of a ShortCut_SelectByNode row, with the same six columns and the same
        ''' position caching as ShortcutLoadById.
        ''' </summary>
        Private Class ShortcutLoadByNode
            Inherits Provider.StoredProcedureWrapperBase

            Private _ShortCutId As Integer
            Private _NodeId As Integer
            Private _NodeType As Integer
            Private _TableId As Integer
            Private _RecordId As Integer
            Private _Type As Integer

            Public Sub New(dataReader As SqlClient.SqlDataReader)
                MyBase.new(dataReader)
            End Sub

            ''' <summary>
            ''' Caches the positions of the six columns by name; the result set must contain every
            ''' one of these column names.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _ShortCutId = GartaNiaDB.SQLDataReader.GetOrdinal("ShortCutId")
                _NodeId = GartaNiaDB.SQLDataReader.GetOrdinal("NodeId")
                _NodeType = GartaNiaDB.SQLDataReader.GetOrdinal("NodeType")
                _TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
                _RecordId = GartaNiaDB.SQLDataReader.GetOrdinal("RecordId")
                _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
            End Sub

            ''' <summary>
            ''' Value of ShortCutId in the current row, valid only after Read has returned True.
            ''' </summary>
            Public ReadOnly Property ShortCutId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ShortCutId)
                End Get
            End Property

            Public ReadOnly Property NodeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_NodeId)
                End Get
            End Property

            Public ReadOnly Property NodeType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_NodeType)
                End Get
            End Property

            Public ReadOnly Property TableId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_TableId)
                End Get
            End Property

            Public ReadOnly Property RecordId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_RecordId)
                End Get
            End Property

            Public ReadOnly Property Type As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Type)
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Typed view of a ShortCut_SelectByParentId row; LoadByParent advances it with Read and
        ''' copies each row through its own FillProperties overload.
        ''' </summary>
        Private Class ShortcutLoadByParent
            Inherits Provider.StoredProcedureWrapperBase

            Private _ShortCutId As Integer
            Private _NodeId As Integer
            Private _NodeType As Integer
            Private _TableId As Integer
            Private _RecordId As Integer
            Private _Type As Integer

            Public Sub New(dataReader As SqlClient.SqlDataReader)
                MyBase.new(dataReader)
            End Sub

            ''' <summary>
            ''' Caches column positions by name; the order of columns in the result set does not
            ''' matter, only their names.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _ShortCutId = GartaNiaDB.SQLDataReader.GetOrdinal("ShortCutId")
                _NodeId = GartaNiaDB.SQLDataReader.GetOrdinal("NodeId")
                _NodeType = GartaNiaDB.SQLDataReader.GetOrdinal("NodeType")
                _TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
                _RecordId = GartaNiaDB.SQLDataReader.GetOrdinal("RecordId")
                _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
            End Sub

            ''' <summary>
            ''' Reads the current row's ShortCutId through GartaNiaDB at the cached position.
            ''' </summary>
            Public ReadOnly Property ShortCutId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ShortCutId)
                End Get
            End Property

            Public ReadOnly Property NodeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_NodeId)
                End Get
            End Property

            Public ReadOnly Property NodeType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_NodeType)
                End Get
            End Property

            Public ReadOnly Property TableId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_TableId)
                End Get
            End Property

            Public ReadOnly Property RecordId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_RecordId)
                End Get
            End Property

            Public ReadOnly Property Type As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Type)
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Typed view of a ShortCut_SelectAll row, read repeatedly by LoadAll until Read returns
        ''' False.
        ''' </summary>
        Private Class ShortcutLoadAll
            Inherits Provider.StoredProcedureWrapperBase

            Private _ShortCutId As Integer
            Private _NodeId As Integer
            Private _NodeType As Integer
            Private _TableId As Integer
            Private _RecordId As Integer
            Private _Type As Integer

            Public Sub New(dataReader As SqlClient.SqlDataReader)
                MyBase.new(dataReader)
            End Sub

            ''' <summary>
            ''' Caches column positions by name for the properties below.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _ShortCutId = GartaNiaDB.SQLDataReader.GetOrdinal("ShortCutId")
                _NodeId = GartaNiaDB.SQLDataReader.GetOrdinal("NodeId")
                _NodeType = GartaNiaDB.SQLDataReader.GetOrdinal("NodeType")
                _TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
                _RecordId = GartaNiaDB.SQLDataReader.GetOrdinal("RecordId")
                _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
            End Sub

            ''' <summary>
            ''' Reads the current row's ShortCutId at the cached position.
            ''' </summary>
            Public ReadOnly Property ShortCutId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ShortCutId)
                End Get
            End Property

            Public ReadOnly Property NodeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_NodeId)
                End Get
            End Property

            Public ReadOnly Property NodeType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_NodeType)
                End Get
            End Property

            Public ReadOnly Property TableId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_TableId)
                End Get
            End Property

            Public ReadOnly Property RecordId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_RecordId)
                End Get
            End Property

            Public ReadOnly Property Type As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Type)
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Typed view of a ShortCut_LoadShortCutsByParent row, used only by LoadAllByParent.
        ''' </summary>
        Private Class Shortcut_LoadAllByParent
            Inherits Provider.StoredProcedureWrapperBase

            Private _ShortCutId As Integer
            Private _NodeId As Integer
            Private _NodeType As Integer
            Private _TableId As Integer
            Private _RecordId As Integer
            Private _Type As Integer

            Public Sub New(dataReader As SqlClient.SqlDataReader)
                MyBase.new(dataReader)
            End Sub

            ''' <summary>
            ''' Caches the positions of the same six columns by name, so that procedure must return
            ''' them under these names.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _ShortCutId = GartaNiaDB.SQLDataReader.GetOrdinal("ShortCutId")
                _NodeId = GartaNiaDB.SQLDataReader.GetOrdinal("NodeId")
                _NodeType = GartaNiaDB.SQLDataReader.GetOrdinal("NodeType")
                _TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
                _RecordId = GartaNiaDB.SQLDataReader.GetOrdinal("RecordId")
                _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
            End Sub

            ''' <summary>
            ''' Reads the current row's ShortCutId at the cached position; the remaining getters do
            ''' the same for NodeId, NodeType, TableId, RecordId and Type.
            ''' </summary>
            Public ReadOnly Property ShortCutId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ShortCutId)
                End Get
            End Property

            Public ReadOnly Property NodeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_NodeId)
                End Get
            End Property

            Public ReadOnly Property NodeType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_NodeType)
                End Get
            End Property

            Public ReadOnly Property TableId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_TableId)
                End Get
            End Property

            Public ReadOnly Property RecordId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_RecordId)
                End Get
            End Property

            Public ReadOnly Property Type As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Type)
                End Get
            End Property
        End Class
    End Class


End Namespace
