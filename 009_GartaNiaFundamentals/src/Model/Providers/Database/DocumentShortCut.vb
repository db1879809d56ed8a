' Stores and loads document shortcuts in SQL Server through stored procedures, turning result rows
' into DocumentShortCut model objects. Save and Delete each open their own connection and close it
' in a Finally block. The loaders call a *_DR method that opens a connection and returns a reader
' opened with CommandBehavior.CloseConnection, so closing that reader later also closes the
' connection. Each reader is wrapped in a private class that looks up column positions by name and
' exposes them as integer properties, which the loaders copy into new model objects. Move and
' LoadShortCutId hand the work to the provider's Shortcut object, and Copy is built from LoadById,
' an existence check, Clone and Save.
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Enums
Imports Microsoft.Data.SqlClient

Imports GartaNia.Fundamentals.Model.Interface
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Providers.Database
  Public Class DocumentShortCut
    Inherits Providers.DocumentShortCut

    Public Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Gives typed access to the base class's provider, which must be a database Provider. Every
    ''' method here uses it for the connection string and the current user id.
    ''' </summary>
    Private ReadOnly Property DatabaseProvider() As Provider
      Get
        Return CType(MyBase.Provider, Provider)
      End Get
    End Property

    ''' <summary>
    ''' Sends every shortcut field plus the provider's UserId to ShortCut_Save, and returns whatever
    ''' integer the procedure returns. For example, if the procedure ends with RETURN 42, Save
    ''' returns 42.
    ''' </summary>
    Public Overrides Function Save(ByVal documentShortCut As GartaNia.Fundamentals.Model.DocumentShortCut) As Integer
      Dim conn As SqlConnection = New SqlConnection(Me.DatabaseProvider.ConnectionString)
      Dim comm As SqlCommand = New SqlCommand("ShortCut_Save", conn)
      comm.Parameters.Add("@ShortCutId", SqlDbType.Int).Value = documentShortCut.ShortCutId
      comm.Parameters.Add("@TableId", SqlDbType.Int).Value = documentShortCut.TableId
      comm.Parameters.Add("@RecordId", SqlDbType.Int).Value = documentShortCut.RecordID
      comm.Parameters.Add("@NodeType", SqlDbType.Int).Value = documentShortCut.NodeType
      comm.Parameters.Add("@NodeId", SqlDbType.Int).Value = documentShortCut.NodeId
      comm.Parameters.Add("@Type", SqlDbType.Int).Value = CInt(documentShortCut.Type)
      comm.Parameters.Add("@UserId", SqlDbType.Int).Value = Me.DatabaseProvider.UserId
      ' Declared as ReturnValue so the procedure's RETURN result is placed here once
      ' ExecuteNonQuery finishes.
      comm.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
      comm.CommandType = CommandType.StoredProcedure
      Try
        conn.Open()
        comm.ExecuteNonQuery()
      Finally
        ' The connection is closed even if the call throws. The return value is read only after
        ' this point, and it stays available on the command object.
        conn.Close()
      End Try
      ' Reached only when the call succeeded, because an exception from Open or ExecuteNonQuery
      ' leaves the method before this line.
      Return CInt(comm.Parameters.Item("@ReturnId").Value)
    End Function

    ''' <summary>
    ''' Deletes by id through ShortCut_DeleteById and also passes the acting user. It returns
    ''' nothing, so a missing id is not reported here.
    ''' </summary>
    Public Overrides Sub Delete(ByVal documentShortCutId As Integer)
      Dim conn As SqlConnection = New SqlConnection(Me.DatabaseProvider.ConnectionString)
      Dim comm As SqlCommand = New SqlCommand("ShortCut_DeleteById", conn)
      comm.Parameters.Add("@ShortCutId", SqlDbType.Int).Value = documentShortCutId
      comm.Parameters.Add("@UserId", SqlDbType.Int).Value = Me.DatabaseProvider.UserId
      comm.CommandType = CommandType.StoredProcedure
      Try
        conn.Open()
        comm.ExecuteNonQuery()
      Finally
        conn.Close()
      End Try
    End Sub

    ''' <summary>
    ''' Returns Nothing when the procedure gives back no row, and otherwise builds the object from
    ''' the first row only. Callers such as Copy rely on that Nothing to detect a missing shortcut.
    ''' </summary>
    Public Overrides Function LoadById(ByVal id As Integer) As GartaNia.Fundamentals.Model.DocumentShortCut
      Dim dr As GetShortCutById = Nothing
      Dim documentShortCut As GartaNia.Fundamentals.Model.DocumentShortCut = Nothing
      Try
        dr = New GetShortCutById(Me.GetShortCutById_DR(id))
        If dr.Read Then
          With dr
            documentShortCut = New GartaNia.Fundamentals.Model.DocumentShortCut(Me.DatabaseProvider)
            documentShortCut.ShortCutId = dr.ShortCutId
            ' The stored integers are cast straight into the enums, so an unknown value becomes an
            ' unnamed enum value rather than raising an error.
            documentShortCut.NodeType = CType(dr.NodeType, NodeType)
            documentShortCut.NodeId = dr.NodeId
            documentShortCut.RecordID = dr.RecordId
            documentShortCut.Type = CType(dr.Type, Enums.ShortCutType)
          End With
        End If
      Finally
        ' dr stays Nothing if creating the reader failed, so the check avoids calling Close on
        ' nothing. Closing the reader also releases the connection.
        If Not dr Is Nothing Then dr.Close()
      End Try
      Return documentShortCut
    End Function

    ''' <summary>
    ''' Opens the connection and hands its ownership to the returned reader through CloseConnection.
    ''' The caller must close the reader, or the connection stays open.
    ''' </summary>
    Public Function GetShortCutById_DR(ByVal id As Integer) As SqlDataReader
      Dim conn As SqlConnection = New SqlConnection(Me.DatabaseProvider.ConnectionString)
      Dim comm As SqlCommand = New SqlCommand("ShortCut_SelectById", conn)
      comm.CommandType = CommandType.StoredProcedure
      comm.Parameters.Add("ShortCutId", SqlDbType.Int).Value = id
      ' Open sits outside the Try because a failed Open leaves nothing to close.
      conn.Open()
      Try
        Return comm.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        conn.Close()
        Throw
      End Try
    End Function

    ''' <summary>
    ''' Wraps the ShortCut_SelectById result set. Its fields hold column positions, not row values.
    ''' </summary>
    Private Class GetShortCutById
      Inherits Provider.StoredProcedureWrapperBase
      Public Sub New(ByVal dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      Private _ShortCutId As Integer
      Private _NodeId As Integer
      Private _NodeType As Integer
      Private _TableId As Integer
      Private _RecordId As Integer
      Private _Type As Integer

      ''' <summary>
      ''' Looks up each column's position by name once, so each property below reads by index. This
      ''' throws if the result set lacks any of the six columns, including TableId.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        Me._ShortCutId = Me.SQLDataReader.GetOrdinal("ShortCutId")
        Me._NodeId = Me.SQLDataReader.GetOrdinal("NodeId")
        Me._NodeType = Me.SQLDataReader.GetOrdinal("NodeType")
        Me._TableId = Me.SQLDataReader.GetOrdinal("TableId")
        Me._RecordId = Me.SQLDataReader.GetOrdinal("RecordId")
        Me._Type = Me.SQLDataReader.GetOrdinal("Type")
      End Sub

      Public ReadOnly Property ShortCutId() As Integer
        Get
          Return Me.GetInteger(Me._ShortCutId)
        End Get
      End Property

      Public ReadOnly Property NodeId() As Integer
        Get
          Return Me.GetInteger(Me._NodeId)
        End Get
      End Property

      Public ReadOnly Property NodeType() As Integer
        Get
          Return Me.GetInteger(Me._NodeType)
        End Get
      End Property

      Public ReadOnly Property TableId() As Integer
        Get
          Return Me.GetInteger(Me._TableId)
        End Get
      End Property

      Public ReadOnly Property RecordId() As Integer
        Get
          Return Me.GetInteger(Me._RecordId)
        End Get
      End Property

      Public ReadOnly Property Type() As Integer
        Get
          Return Me.GetInteger(Me._Type)
        End Get
      End Property
    End Class

    ''' <summary>
    ''' Passes the call straight to the provider's Shortcut object and adds no logic of its own.
    ''' </summary>
    Public Overrides Sub Move(ByVal documentShortCutId As Integer, ByVal moveToId As Integer, ByVal moveToNodeType As GartaNia.Fundamentals.Enums.NodeType)
      Me.DatabaseProvider.Shortcut.Move(documentShortCutId, moveToId, moveToNodeType)
    End Sub

    Public Overrides Function LoadShortCutId(ByVal nodeId As Integer, ByVal nodeType As GartaNia.Fundamentals.Enums.NodeType, ByVal recordId As Integer) As Integer
      ' Every call from this class uses the same fixed TableId value, so callers supply only the
      ' node and the record.
      Return Me.DatabaseProvider.Shortcut.LoadShortCutId(nodeId, nodeType, recordId, CType(5, GartaNia.Fundamentals.Enums.TableId))

    End Function

    ''' <summary>
    ''' Returns -1 when the target node already has a shortcut to the same record and table. Returns
    ''' 0 when the source is not found or Clone gives Nothing. Otherwise it returns the result of
    ''' saving the new copy.
    ''' </summary>
    Public Overrides Function Copy(ByVal shortCutId As Integer, ByVal copyToId As Integer, ByVal copyToNodeType As GartaNia.Fundamentals.Enums.NodeType) As Integer
      Dim DocumentShortCut As GartaNia.Fundamentals.Model.DocumentShortCut = GartaNia.Fundamentals.Model.DocumentShortCut.LoadById(Me.DatabaseProvider, shortCutId)
      If Not DocumentShortCut Is Nothing Then
        ' For example, copying shortcut 10 to node 7 returns -1 if node 7 already has a shortcut
        ' with shortcut 10's RecordID and TableId, and nothing is written.
        If GartaNia.Fundamentals.Model.Shortcut.Shortcut.Exists(Me.DatabaseProvider, copyToId, copyToNodeType, DocumentShortCut.RecordID, DocumentShortCut.TableId) Then
          Return -1
        Else
          Dim newShortCut As GartaNia.Fundamentals.Model.DocumentShortCut = DocumentShortCut.Clone
          If Not newShortCut Is Nothing Then
            ' The clone keeps the source's record and type but gets id 0 and the destination node.
            ' The source shortcut is left unchanged.
            newShortCut.ShortCutId = 0
            newShortCut.NodeId = copyToId
            newShortCut.NodeType = copyToNodeType
            Return newShortCut.Save()
          End If
        End If
      End If
      Return 0
    End Function

    ''' <summary>
    ''' Passes idList to the procedure as one NVarChar string and adds one object per returned row.
    ''' With no rows it returns an empty list, not Nothing.
    ''' </summary>
    Public Overrides Function LoadListFromIdList(ByVal parentNodeId As Integer, ByVal parentNodeType As NodeType, ByVal idList As String) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.DocumentShortCut)
      Dim objectList As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.DocumentShortCut) = New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.DocumentShortCut)()
      Dim dr As DocumentShortcut_LoadListFromListId = Nothing
      Try
        dr = New DocumentShortcut_LoadListFromListId(Me.DocumentShortcut_LoadListFromListId_DR(parentNodeId, parentNodeType, idList))
        While dr.Read
          Dim objectData As GartaNia.Fundamentals.Model.DocumentShortCut = New GartaNia.Fundamentals.Model.DocumentShortCut(Me.DatabaseProvider)
          Me.FillProperties(objectData, dr)
          objectList.Add(objectData)
        End While
      Finally
        If Not dr Is Nothing Then dr.Close()
      End Try
      Return objectList
    End Function

    ''' <summary>
    ''' One of two overloads that differ only in the wrapper type, so each loader picks its own. It
    ''' copies the same five fields and does not copy TableId.
    ''' </summary>
    Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.DocumentShortCut, ByVal dr As DocumentShortcut_LoadListFromListId)
      ObjectData.ShortCutId = dr.ShortCutId
      ObjectData.NodeId = dr.NodeId
      ObjectData.NodeType = CType(dr.NodeType, GartaNia.Fundamentals.Enums.NodeType)
      ObjectData.RecordID = dr.RecordId
      ObjectData.Type = CType(dr.Type, GartaNia.Fundamentals.Enums.ShortCutType)
    End Sub

    ''' <summary>
    ''' Works the same way as GetShortCutById_DR: the returned reader owns the connection, and a
    ''' failed ExecuteReader closes it before rethrowing.
    ''' </summary>
    Private Function DocumentShortcut_LoadListFromListId_DR(ByVal parentNodeId As Integer, ByVal parentNodeType As NodeType, ByVal idList As String) As SqlDataReader
      Dim conn As SqlConnection = New SqlConnection(Me.DatabaseProvider.ConnectionString)
      Dim comm As SqlCommand = New SqlCommand("DocumentShortcut_LoadListFromListId", conn)
      comm.Parameters.Add("@ParentNodeId", SqlDbType.Int).Value = parentNodeId
      comm.Parameters.Add("@ParentNodeType", SqlDbType.Int).Value = CInt(parentNodeType)
      comm.Parameters.Add("@IdList", SqlDbType.NVarChar).Value = idList
      comm.CommandType = CommandType.StoredProcedure
      conn.Open()
      Try
        Return comm.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        conn.Close()
        Throw
      End Try
    End Function

    ''' <summary>
    ''' Same column layout as GetShortCutById, but bound to the DocumentShortcut_LoadListFromListId
    ''' result set so the matching FillProperties overload applies.
    ''' </summary>
    Private Class DocumentShortcut_LoadListFromListId
      Inherits Provider.StoredProcedureWrapperBase
      Public Sub New(ByVal dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      Private _ShortCutId As Integer
      Private _NodeId As Integer
      Private _NodeType As Integer
      Private _TableId As Integer
      Private _RecordId As Integer
      Private _Type As Integer

      ''' <summary>
      ''' All six column names must be present in this procedure's result set.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        Me._ShortCutId = Me.SQLDataReader.GetOrdinal("ShortCutId")
        Me._NodeId = Me.SQLDataReader.GetOrdinal("NodeId")
        Me._NodeType = Me.SQLDataReader.GetOrdinal("NodeType")
        Me._TableId = Me.SQLDataReader.GetOrdinal("TableId")
        Me._RecordId = Me.SQLDataReader.GetOrdinal("RecordId")
        Me._Type = Me.SQLDataReader.GetOrdinal("Type")
      End Sub

      Public ReadOnly Property ShortCutId() As Integer
        Get
          Return Me.GetInteger(Me._ShortCutId)
        End Get
      End Property

      Public ReadOnly Property NodeId() As Integer
        Get
          Return Me.GetInteger(Me._NodeId)
        End Get
      End Property

      Public ReadOnly Property NodeType() As Integer
        Get
          Return Me.GetInteger(Me._NodeType)
        End Get
      End Property

      Public ReadOnly Property TableId() As Integer
        Get
          Return Me.GetInteger(Me._TableId)
        End Get
      End Property

      Public ReadOnly Property RecordId() As Integer
        Get
          Return Me.GetInteger(Me._RecordId)
        End Get
      End Property

      Public ReadOnly Property Type() As Integer
        Get
          Return Me.GetInteger(Me._Type)
        End Get
      End Property
    End Class

    ''' <summary>
    ''' Loads every shortcut under the given parent node and type. It returns an empty list when
    ''' there are none.
    ''' </summary>
    Public Overrides Function LoadByParent(ByVal parentNodeId As Integer, ByVal parentNodeType As NodeType) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.DocumentShortCut)
      Dim objectList As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.DocumentShortCut) = New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.DocumentShortCut)()
      Dim dr As DocumentShortcut_LoadByParent = Nothing
      Try
        dr = New DocumentShortcut_LoadByParent(Me.DocumentShortcut_LoadByParent_DR(parentNodeId, parentNodeType))
        While dr.Read
          Dim objectData As GartaNia.Fundamentals.Model.DocumentShortCut = New GartaNia.Fundamentals.Model.DocumentShortCut(Me.DatabaseProvider)
          Me.FillProperties(objectData, dr)
          objectList.Add(objectData)
        End While
      Finally
        ' Closing the wrapper's reader in Finally also closes the connection, even if filling a
        ' row throws partway through the loop.
        If Not dr Is Nothing Then dr.Close()
      End Try
      Return objectList
    End Function

    ''' <summary>
    ''' The overload for DocumentShortcut_LoadByParent rows. It has the same mapping as the other
    ''' overload, so a change to one usually needs the same change in the other.
    ''' </summary>
    Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.DocumentShortCut, ByVal dr As DocumentShortcut_LoadByParent)
      ObjectData.ShortCutId = dr.ShortCutId
      ObjectData.NodeId = dr.NodeId
      ObjectData.NodeType = CType(dr.NodeType, GartaNia.Fundamentals.Enums.NodeType)
      ObjectData.RecordID = dr.RecordId
      ObjectData.Type = CType(dr.Type, GartaNia.Fundamentals.Enums.ShortCutType)
    End Sub

    ''' <summary>
    ''' Same pattern as the other _DR methods: Open runs outside the Try, and the returned reader
    ''' owns the connection.
    ''' </summary>
    Private Function DocumentShortcut_LoadByParent_DR(ByVal parentNodeId As Integer, ByVal parentNodeType As NodeType) As SqlDataReader
      Dim conn As SqlConnection = New SqlConnection(Me.DatabaseProvider.ConnectionString)
      Dim comm As SqlCommand = New SqlCommand("DocumentShortcut_LoadByParent", conn)
      comm.Parameters.Add("@ParentNodeId", SqlDbType.Int).Value = parentNodeId
      comm.Parameters.Add("@ParentNodeType", SqlDbType.Int).Value = CInt(parentNodeType)
      comm.CommandType = CommandType.StoredProcedure
      conn.Open()
      Try
        Return comm.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        conn.Close()
        Throw
      End Try
    End Function

    ''' <summary>
    ''' Wraps the DocumentShortcut_LoadByParent result set. It exists as a separate type so
    ''' FillProperties can be overloaded on it.
    ''' </summary>
    Private Class DocumentShortcut_LoadByParent
      Inherits Provider.StoredProcedureWrapperBase
      Public Sub New(ByVal dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      Private _ShortCutId As Integer
      Private _NodeId As Integer
      Private _NodeType As Integer
      Private _TableId As Integer
      Private _RecordId As Integer
      Private _Type As Integer

      ''' <summary>
      ''' The column positions are found by name, so the procedure may return its columns in any
      ''' order as long as all six names are present.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        Me._ShortCutId = Me.SQLDataReader.GetOrdinal("ShortCutId")
        Me._NodeId = Me.SQLDataReader.GetOrdinal("NodeId")
        Me._NodeType = Me.SQLDataReader.GetOrdinal("NodeType")
        Me._TableId = Me.SQLDataReader.GetOrdinal("TableId")
        Me._RecordId = Me.SQLDataReader.GetOrdinal("RecordId")
        Me._Type = Me.SQLDataReader.GetOrdinal("Type")
      End Sub

      Public ReadOnly Property ShortCutId() As Integer
        Get
          Return Me.GetInteger(Me._ShortCutId)
        End Get
      End Property

      Public ReadOnly Property NodeId() As Integer
        Get
          Return Me.GetInteger(Me._NodeId)
        End Get
      End Property

      Public ReadOnly Property NodeType() As Integer
        Get
          Return Me.GetInteger(Me._NodeType)
        End Get
      End Property

      Public ReadOnly Property TableId() As Integer
        Get
          Return Me.GetInteger(Me._TableId)
        End Get
      End Property

      Public ReadOnly Property RecordId() As Integer
        Get
          Return Me.GetInteger(Me._RecordId)
        End Get
      End Property

      Public ReadOnly Property Type() As Integer
        Get
          Return Me.GetInteger(Me._Type)
        End Get
      End Property
    End Class

  End Class
End Namespace
