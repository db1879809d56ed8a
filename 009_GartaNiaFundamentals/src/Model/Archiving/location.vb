' Describes the Location table for the archive, where each row places a location in a tree.
' Table-level properties give its name, folder, description, a primary key on LocationId and three
' foreign keys. Each attributed property defines one column, coded c1 through c7 in declaration
' order. Two keys tie NodeType and ParentType to LocationType.TypeId, the primary key that
' LocationType declares. A third key ties ParentLocationId back to LocationId in this same table.
Namespace Model.Archiving
    Public Class Location
        Inherits Table

#Region " Constructors "

        Friend Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

#End Region

#Region " Table "

        ''' <summary>
        ''' Each get returns a new object with no provider, which is enough for reading the fixed
        ''' table metadata below.
        ''' </summary>
        Public Overloads Shared ReadOnly Property Instance As Location
            Get
                Return New Location(Nothing)
            End Get
        End Property

        Public Overrides ReadOnly Property NextColumnIndex As Integer
            Get
                Return 0
            End Get
        End Property

        <Archivable()>
        Public Overrides ReadOnly Property TableName As String
            Get
                Return "Location"
            End Get
        End Property

        <Archivable()>
        Public Overrides ReadOnly Property Folder As String
            Get
                Return "table5"
            End Get
        End Property

        <Archivable()>
        Public Overrides ReadOnly Property TableDescription As String
            Get
                Return "Table which contains location of documents"
            End Get
        End Property

        <Archivable()>
        Public Overrides ReadOnly Property PrimaryKey As PrimaryKey
            Get
                Return New PrimaryKey("PK_LocationId", "LocationId")
            End Get
        End Property

        ''' <summary>
        ''' Builds a new list on every get, so changes a caller makes to the returned list are not
        ''' kept. Each entry reads as name, referenced table, column here, referenced column. The
        ''' first maps NodeType to LocationType.TypeId and the second maps ParentType to the same
        ''' column. The third maps ParentLocationId to this table's own LocationId, making the table
        ''' reference itself.
        ''' </summary>
        <Archivable()>
        Public Overrides ReadOnly Property ForeignKeys As List(Of ForeignKey)
            Get
                Return New List(Of ForeignKey) From {
                    New ForeignKey(
                        "FK_LocationType_TypeId_Location_NodeType",
                        "LocationType",
                        "NodeType",
                        "TypeId"
                    ),
                    New ForeignKey(
                        "FK_LocationType_TypeId_Location_ParentType",
                        "LocationType",
                        "ParentType",
                        "TypeId"
                    ),
                    New ForeignKey(
                        "FK_Location_LocationId_Location_ParentLocationId",
                        "Location",
                        "ParentLocationId",
                        "LocationId"
                    )
                }
            End Get
        End Property

#End Region

#Region " LocationId "

        Private _LocationId As Integer

        <Archivable()>
        <ArchivableColumnProperties("LocationId", "c1", "INTEGER", "bigint", "", False, "Location identifier")>
        Public Property LocationId() As Integer

            Get
                Return _LocationId
            End Get

            Set(ByVal Value As Integer)
                _LocationId = Value
            End Set

        End Property

#End Region

#Region " NodeId "

        Private _NodeId As Integer

        <Archivable()>
        <ArchivableColumnProperties("NodeId", "c2", "INTEGER", "bigint", "", False, "Gartania tree node Location identifier")>
        Public Property NodeId() As Integer
            Get
                Return _NodeId
            End Get
            Set(ByVal Value As Integer)
                _NodeId = Value
            End Set
        End Property

#End Region

#Region " NodeType "

        Private _NodeType As Integer

        <Archivable()>
        <ArchivableColumnProperties("NodeType", "c3", "INTEGER", "bigint", "", False, "Gartania tree node Location type")>
        Public Property NodeType() As Integer
            Get
                Return _NodeType
            End Get
            Set(ByVal Value As Integer)
                _NodeType = Value
            End Set
        End Property

#End Region

#Region " ParentNode "

        Private _ParentNode As Integer

        ''' <summary>
        ''' Unlike ParentType and ParentLocationId, this column has no entry in ForeignKeys, and
        ''' neither does NodeId.
        ''' </summary>
        <Archivable()>
        <ArchivableColumnProperties("ParentNode", "c4", "INTEGER", "bigint", "", False, "Parent node identifier")>
        Public Property ParentNode() As Integer
            Get
                Return _ParentNode
            End Get
            Set(ByVal Value As Integer)
                _ParentNode = Value
            End Set
        End Property

#End Region

#Region " ParentType "

        Private _ParentType As Integer

        <Archivable()>
        <ArchivableColumnProperties("ParentType", "c5", "INTEGER", "bigint", "", False, "Parent node type")>
        Public Property ParentType() As Integer
            Get
                Return _ParentType
            End Get
            Set(ByVal Value As Integer)
                _ParentType = Value
            End Set
        End Property

#End Region

#Region " Title "

        ''' <summary>
        ''' TitleMaxLength matches the 255 in both Title column types; the setter stores any string
        ''' without checking its length.
        ''' </summary>
        Public Const TitleMaxLength As Integer = 255

        Private _Title As String

        <Archivable()>
        <ArchivableColumnProperties("Title", "c6", "NATIONAL CHARACTER VARYING(255)", "nvarchar(255)", "", False, "Location title")>
        Public Property Title() As String
            Get
                Return _Title
            End Get
            Set(ByVal value As String)
                _Title = value
            End Set
        End Property

#End Region

#Region " ParentLocationId "

        Private _ParentLocationId As Integer

        ''' <summary>
        ''' Differs from the other six columns only in passing True as the sixth attribute argument.
        ''' It is also the column of the self-referencing foreign key.
        ''' </summary>
        <Archivable()>
        <ArchivableColumnProperties("ParentLocationId", "c7", "INTEGER", "bigint", "", True, "Parent location identifier")>
        Public Property ParentLocationId() As Integer
            Get
                Return _ParentLocationId
            End Get
            Set(ByVal Value As Integer)
                _ParentLocationId = Value
            End Set
        End Property

#End Region

    End Class
End Namespace
