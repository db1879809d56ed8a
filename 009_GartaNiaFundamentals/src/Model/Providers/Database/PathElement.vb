' Builds lists of path elements, each a node with its id, parent id, node type and parent type,
' from two tree stored procedures, and can join one list into a backslash-separated string.
' GetPath reads Tree_GetPathToNode and can rewrite Organization node names with
' OUItemNameFormatter.GetFileName. GetTreePath reads Tree_GetTreePath for a given tree type and
' takes the display name unchanged. Each load gets a SqlDataReader from a private _DR helper that
' opens its own connection under CommandBehavior.CloseConnection. It then wraps the reader in a
' column-mapping class, fills new Model.PathElement objects through a FillProperties overload, and
' closes both the wrapper and the raw reader in Finally.
Imports System.Collections.Generic
Imports Microsoft.Data.SqlClient
Imports System.Data
Imports System.Text
Imports CommonEnums
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Exceptions
Imports GartaNia.Fundamentals.Model.HierachyItems.Organization

Namespace Model.Providers.Database
   ''' <summary>
   ''' Database implementation of Providers.PathElement. GetPathString and the three-argument
   ''' GetPath are extra public members, reachable only through this type.
   ''' </summary>
   Public Class PathElement
      Inherits Providers.PathElement

      ''' <summary>
      ''' Casts the base Provider to the database Provider for its ConnectionString and for
      ''' constructing model objects.
      ''' </summary>
      Private ReadOnly Property DatabaseProvider As Provider
         Get
            Return CType(Me.Provider,Provider)
         End Get
      End Property

      Public Sub New(ByVal provider As Provider)
         MyBase.New(provider)
      End Sub

#Region "GetPath"

      ''' <summary>
      ''' Entry point through the base type. It always passes True, so Organization names come back
      ''' formatted as file names.
      ''' </summary>
      Public Overrides Function GetPath(ByVal nodeType As NodeType, ByVal RecordId As Integer) As GartaNiaObjectList(Of Model.PathElement)
         Return GetPath(nodeType, RecordId, True)
      End Function

      ''' <summary>
      ''' Argument order differs between methods: nodeType comes before recordId here, while
      ''' PathElementGetPath_DR and GetPathString take the id first. Mixing them up silently queries
      ''' the wrong node.
      ''' </summary>
      Public Overloads Function GetPath(ByVal nodeType As NodeType, ByVal recordId As Integer, ByVal formatFileNames As Boolean) As GartaNiaObjectList(Of Model.PathElement)
         Dim objects As GartaNiaObjectList(Of Model.PathElement) = New GartaNiaObjectList(Of Model.PathElement)
         Dim dr As PathElementGetPath
         Dim reader As SqlDataReader = Nothing

         Try
            ' The reader is kept in its own variable so the Finally block can close it even if the
            ' wrapper constructor fails.
            reader = PathElementGetPath_DR(RecordId, nodeType)
            dr = New PathElementGetPath(reader)
            Do While dr.Read()
               Dim ObjectData As Model.PathElement = New Model.PathElement(DatabaseProvider)
               FillProperties(ObjectData, dr, formatFileNames)
               objects.Add(ObjectData)
            Loop
         Finally
            If dr IsNot Nothing Then dr.Close()
            ' The raw reader is closed separately. If New PathElementGetPath throws, dr stays
            ' Nothing, and this is what releases the connection opened by the _DR helper.
            If reader IsNot Nothing Then reader.Close()
         End Try
         Return objects
      End Function

      ''' <summary>
      ''' Appends each element's Name followed by a backslash, including after the last one. For
      ''' names Root, Dept and Team the result is Root\Dept\Team\, and an empty path gives
      ''' String.Empty. The order is the procedure's row order.
      ''' </summary>
      Public Function GetPathString(ByVal id As Integer, ByVal nodeType As NodeType, ByVal formatFileNames As Boolean) As String
         Dim list As GartaNiaObjectList(Of Model.PathElement) = GetPath(nodeType, id, formatFileNames)
         Dim result As String = String.Empty

         For Each element As Model.PathElement In list
            result &= element.Name & "\"
         Next
         Return result
      End Function

      ''' <summary>
      ''' Type must be set before the Organization test, because the test reads ObjectData.Type.
      ''' Every other node type keeps the raw name whatever formatFileNames says.
      ''' </summary>
      Private Sub FillProperties(ByVal ObjectData As Model.PathElement, ByVal dr As PathElementGetPath, ByVal formatFileNames As Boolean)
         ObjectData.Id = dr.recordId
         ObjectData.ParentId = dr.parentId
         ObjectData.Type = CType(dr.nodeType, NodeType)
         ObjectData.ParentType = CType(dr.ParentNodeType, NodeType)

         ObjectData.Name = dr.name

         If ObjectData.Type = NodeType.Organization Then
            If formatFileNames Then
               ' The raw name, the number column and the displayNamePattern column go to
               ' GetFileName, and its result replaces Name.
               ObjectData.Name = OUItemNameFormatter.GetFileName(ObjectData.Name, dr.number, dr.displayNamePattern)
            End If
         End If

      End Sub
#End Region

#Region "GetTreePath"

      ''' <summary>
      ''' Unlike GetPath, this sends the tree type and applies no name formatting. The id comes
      ''' before the node type, as in the _DR helper.
      ''' </summary>
      Public Overrides Function GetTreePath(ByVal id As Integer, ByVal nodeType As NodeType, ByVal treeType As TreeType) As GartaNiaObjectList(Of Model.PathElement)
         Dim objects As GartaNiaObjectList(Of Model.PathElement) = New GartaNiaObjectList(Of Model.PathElement)

         Dim dr As PathElementGetTreePath
         Dim reader As SqlDataReader = Nothing

         Try
            ' Id resolves to the id parameter, because Visual Basic names are case-insensitive.
            reader = PathElementGetTreePath_DR(Id, nodeType, treeType)
            dr = New PathElementGetTreePath(reader)
            Do While dr.Read()
               Dim ObjectData As Model.PathElement = New Model.PathElement(DatabaseProvider)
               FillProperties(ObjectData, dr)
               objects.Add(ObjectData)
            Loop
         Finally
            If dr IsNot Nothing Then dr.Close()
            ' Closed directly for the same reason as in GetPath: a failing wrapper constructor
            ' would otherwise leave the connection open.
            If reader IsNot Nothing Then reader.Close()
         End Try
         Return objects
      End Function

      ''' <summary>
      ''' Name comes from the displayName column. The recordId and name columns used by the GetPath
      ''' overload do not apply to this result.
      ''' </summary>
      Private Sub FillProperties(ByVal ObjectData As Model.PathElement, ByVal dr As PathElementGetTreePath)
         ObjectData.Id = dr.id
         ObjectData.ParentId = dr.parentId
         ObjectData.Type = CType(dr.nodeType, NodeType)
         ObjectData.Name = dr.displayName
         ObjectData.ParentType = CType(dr.parentType, NodeType)
      End Sub

#End Region

      Private Function PathElementGetPath_DR(ByVal Id As Integer, ByVal Type As NodeType) As SqlDataReader
         Dim conn As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
         Dim cmd As SqlCommand = New SqlCommand("Tree_GetPathToNode", conn)
         cmd.Parameters.Add("@recordId", SqlDbType.Int).Value = Id
         cmd.Parameters.Add("@tableId", SqlDbType.Int).Value = Type
         cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = 0
         cmd.CommandType = CommandType.StoredProcedure
         conn.Open()
         ' If ExecuteReader fails, no reader owns the connection yet, so it is closed here and the
         ' error is rethrown. On success, closing the reader closes the connection.
         Try
            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
         Catch
            conn.Close()
            Throw
         End Try
      End Function

      ''' <summary>
      ''' Same ownership and failure handling as PathElementGetPath_DR. The node type and tree type
      ''' are sent as their Integer values.
      ''' </summary>
      Private Function PathElementGetTreePath_DR(ByVal id As Integer, ByVal nodeType As NodeType, ByVal treeType As TreeType) As SqlDataReader
         Dim conn As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
         Dim cmd As SqlCommand = New SqlCommand("Tree_GetTreePath", conn)
         cmd.Parameters.Add("@id", SqlDbType.Int).Value = Id
         cmd.Parameters.Add("@nodeType", SqlDbType.Int).Value = nodeType
         cmd.Parameters.Add("@treeType", SqlDbType.Int).Value = treeType
         cmd.CommandType = CommandType.StoredProcedure
         conn.Open()
         Try
            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
         Catch
            conn.Close()
            Throw
         End Try
      End Function

#Region "Private Class PathElementGetPath"
      ''' <summary>
      ''' Typed view over Tree_GetPathToNode rows. Each of the thirteen columns listed in GetOrdinal
      ''' is located by name and read through its own property.
      ''' </summary>
      Private Class PathElementGetPath
         Inherits Provider.StoredProcedureWrapperBase

         Public Sub New(ByVal dataReader As SqlDataReader)
            MyBase.New(dataReader)
         End Sub


         Private _recordId As Int32
         Private _parentId As Int32
         Private _nodeType As Int32
         Private _counter As Int32
         Private _name As Int32
         Private _FullOffline As Int32
         Private _IsOffline As Int32
         Private _displayNamePattern As Int32
         Private _number As Int32
         Private _HasDocumentsOrDocumentShortCuts As Int32
         Private _HasChildNodes As Int32
         Private _ParentNodeType As Int32
         Private _HasWebPage As Int32

         ''' <summary>
         ''' Stores the position of every named column once so the getters read by index. The
         ''' procedure's result must keep these names.
         ''' </summary>
         Protected Overrides Sub GetOrdinal()
            _recordId = GartaNiaDB.SQLDataReader.GetOrdinal("recordId")
            _parentId = GartaNiaDB.SQLDataReader.GetOrdinal("parentId")
            _nodeType = GartaNiaDB.SQLDataReader.GetOrdinal("nodeType")
            _counter = GartaNiaDB.SQLDataReader.GetOrdinal("counter")
            _name = GartaNiaDB.SQLDataReader.GetOrdinal("name")
            _FullOffline = GartaNiaDB.SQLDataReader.GetOrdinal("FullOffline")
            _IsOffline = GartaNiaDB.SQLDataReader.GetOrdinal("IsOffline")
            _displayNamePattern = GartaNiaDB.SQLDataReader.GetOrdinal("displayNamePattern")
            _number = GartaNiaDB.SQLDataReader.GetOrdinal("number")
            _HasDocumentsOrDocumentShortCuts = GartaNiaDB.SQLDataReader.GetOrdinal("HasDocumentsOrDocumentShortCuts")
            _HasChildNodes = GartaNiaDB.SQLDataReader.GetOrdinal("HasChildNodes")
            _ParentNodeType = GartaNiaDB.SQLDataReader.GetOrdinal("ParentNodeType")
            _HasWebPage = GartaNiaDB.SQLDataReader.GetOrdinal("HasWebPage")
         End Sub

#Region "Properties"
         Public ReadOnly Property recordId() As Integer
            Get
               Return GartaNiaDB.GetInteger(_recordId)
            End Get
         End Property

         Public ReadOnly Property parentId() As Integer
            Get
               Return GartaNiaDB.GetInteger(_parentId)
            End Get
         End Property

         Public ReadOnly Property nodeType() As Integer
            Get
               Return GartaNiaDB.GetInteger(_nodeType)
            End Get
         End Property

         Public ReadOnly Property counter() As Integer
            Get
               Return GartaNiaDB.GetInteger(_counter)
            End Get
         End Property

         Public ReadOnly Property name() As String
            Get
               Return GartaNiaDB.GetString(_name)
            End Get
         End Property

         ''' <summary>
         ''' Read as an Integer, while the similarly named IsOffline is read as a Boolean.
         ''' </summary>
         Public ReadOnly Property FullOffline() As Integer
            Get
               Return GartaNiaDB.GetInteger(_FullOffline)
            End Get
         End Property

         Public ReadOnly Property IsOffline() As Boolean
            Get
               Return GartaNiaDB.GetBoolean(_IsOffline)
            End Get
         End Property

         Public ReadOnly Property displayNamePattern() As String
            Get
               Return GartaNiaDB.GetString(_displayNamePattern)
            End Get
         End Property

         ''' <summary>
         ''' The number column is read as text and passed to GetFileName in that form.
         ''' </summary>
         Public ReadOnly Property number() As String
            Get
               Return GartaNiaDB.GetString(_number)
            End Get
         End Property

         Public ReadOnly Property HasDocumentsOrDocumentShortCuts() As Boolean
            Get
               Return GartaNiaDB.GetBoolean(_HasDocumentsOrDocumentShortCuts)
            End Get
         End Property

         Public ReadOnly Property HasChildNodes() As Boolean
            Get
               Return GartaNiaDB.GetBoolean(_HasChildNodes)
            End Get
         End Property

         Public ReadOnly Property ParentNodeType() As Integer
            Get
               Return GartaNiaDB.GetInteger(_ParentNodeType)
            End Get
         End Property

         Public ReadOnly Property HasWebPage() As Boolean
            Get
               Return GartaNiaDB.GetBoolean(_HasWebPage)
            End Get
         End Property
#End Region

      End Class
#End Region

#Region "Private Class PathElementGetTreePath"
      ''' <summary>
      ''' Typed view over Tree_GetTreePath rows, with six columns whose names differ from those of
      ''' Tree_GetPathToNode.
      ''' </summary>
      Private Class PathElementGetTreePath
         Inherits Provider.StoredProcedureWrapperBase

         Public Sub New(ByVal dataReader As SqlDataReader)
            MyBase.New(dataReader)
         End Sub

         Private _id As Int32
         Private _nodeType As Int32
         Private _parentId As Int32
         Private _parentType As Int32
         Private _displayName As Int32
         Private _counter As Int32


         ''' <summary>
         ''' Stores the positions of the six columns for the getters below. A renamed column in the
         ''' procedure must be renamed here as well.
         ''' </summary>
         Protected Overrides Sub GetOrdinal()
            _id = GartaNiaDB.SQLDataReader.GetOrdinal("id")
            _nodeType = GartaNiaDB.SQLDataReader.GetOrdinal("nodeType")
            _parentId = GartaNiaDB.SQLDataReader.GetOrdinal("parentId")
            _parentType = GartaNiaDB.SQLDataReader.GetOrdinal("parentType")
            _displayName = GartaNiaDB.SQLDataReader.GetOrdinal("displayName")
            _counter = GartaNiaDB.SQLDataReader.GetOrdinal("counter")
         End Sub

#Region "Properties"
         Public ReadOnly Property id() As Integer
            Get
               Return GartaNiaDB.GetInteger(_id)
            End Get
         End Property

         Public ReadOnly Property nodeType() As Integer
            Get
               Return GartaNiaDB.GetInteger(_nodeType)
            End Get
         End Property

         Public ReadOnly Property parentId() As Integer
            Get
               Return GartaNiaDB.GetInteger(_parentId)
            End Get
         End Property

         Public ReadOnly Property parentType() As Integer
            Get
               Return GartaNiaDB.GetInteger(_parentType)
            End Get
         End Property

         Public ReadOnly Property displayName() As String
            Get
               Return GartaNiaDB.GetString(_displayName)
            End Get
         End Property

         Public ReadOnly Property counter() As Integer
            Get
               Return GartaNiaDB.GetInteger(_counter)
            End Get
         End Property

#End Region
      End Class
#End Region

   End Class

End Namespace
