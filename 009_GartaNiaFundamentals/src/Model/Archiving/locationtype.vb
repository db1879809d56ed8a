' Describes the LocationType table for the archive, a two-column table of a TypeId and a Title.
' Its table-level properties report the name, folder, description and a primary key on TypeId, and
' it declares no foreign keys of its own. Location points both its NodeType and ParentType columns
' at this TypeId.
Imports GartaNia.Fundamentals.Model.Archiving
Namespace Model.Archiving
    Public Class LocationType
        Inherits Table

#Region " Constructors "

        Friend Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

#End Region

#Region " Table "

        ''' <summary>
        ''' Returns a new object with no provider on each get, which is enough for reading the
        ''' metadata without loading rows.
        ''' </summary>
        Public Overloads Shared ReadOnly Property Instance As LocationType
            Get
                Return New LocationType(Nothing)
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
                Return "LocationType"
            End Get
        End Property

        <Archivable()>
        Public Overrides ReadOnly Property Folder As String
            Get
                Return "table6"
            End Get
        End Property

        <Archivable()>
        Public Overrides ReadOnly Property TableDescription As String
            Get
                Return "Table which contains location types"
            End Get
        End Property

        <Archivable()>
        Public Overrides ReadOnly Property PrimaryKey As PrimaryKey
            Get
                Return New PrimaryKey("PK_TypeId", "TypeId")
            End Get
        End Property

        ''' <summary>
        ''' Returns Nothing instead of an empty list, so callers must check for it before iterating.
        ''' </summary>
        <Archivable()>
        Public Overrides ReadOnly Property ForeignKeys As List(Of ForeignKey)
            Get
                Return Nothing
            End Get
        End Property

#End Region

#Region " TypeId "

        Private _TypeId As Integer

        <Archivable()>
        <ArchivableColumnProperties("TypeId", "c1", "INTEGER", "bigint", "", False, "Location type identifier")>
        Public Property TypeId() As Integer

            Get
                Return _TypeId
            End Get

            Set(ByVal Value As Integer)
                _TypeId = Value
            End Set

        End Property

#End Region

#Region " Title "

        Public Const TitleMaxLength As Integer = 255
        Private _Title As String

        ''' <summary>
        ''' The 255 in both column types matches TitleMaxLength, which the setter leaves unchecked.
        ''' </summary>
        <Archivable()>
        <ArchivableColumnProperties("Title", "c2", "NATIONAL CHARACTER VARYING(255)", "nvarchar(255)", "", False, "Location type name")>
        Public Property Title() As String

            Get
                Return _Title
            End Get

            Set(ByVal value As String)
                _Title = value
            End Set

        End Property

#End Region

    End Class
End Namespace
