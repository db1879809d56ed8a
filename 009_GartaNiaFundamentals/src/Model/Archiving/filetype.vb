' Describes the FileType table for the archive, both as table metadata and as row values.
' Table-level properties report its name, folder, description, a primary key on FileTypeId and no
' foreign keys. The attributed FileTypeId and Name properties each define one column. LoadAll
' reads the model's file types through a provider and wraps each one in an object of this class,
' copying its identifier and name.
Imports GartaNia.Fundamentals.Model.Archiving
Namespace Model.Archiving
    Public Class FileType
        Inherits Table

#Region " Constructors "

        Friend Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Copies only FileTypeId and Name from the model object; a Nothing originalItem raises
        ''' NullReferenceException on the first property read.
        ''' </summary>
        Friend Sub New(ByVal provider As Provider, ByVal originalItem As Model.FileType)
            MyBase.New(provider)

            FileTypeId = originalItem.FileTypeId
            Name = originalItem.Name
        End Sub

#End Region

#Region " Table "

        ''' <summary>
        ''' Each get builds a fresh object with no provider, which is enough for reading the
        ''' table-level metadata below.
        ''' </summary>
        Public Overloads Shared ReadOnly Property Instance As FileType
            Get
                Return New FileType(Nothing)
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
                Return "FileType"
            End Get
        End Property


        <Archivable()>
        Public Overrides ReadOnly Property Folder As String
            Get
                Return "table8"
            End Get
        End Property

        <Archivable()>
        Public Overrides ReadOnly Property TableDescription As String
            Get
                Return "Table which contains File types"
            End Get
        End Property

        <Archivable()>
        Public Overrides ReadOnly Property PrimaryKey As PrimaryKey
            Get
                Return New PrimaryKey("PK_FileTypeId", "FileTypeId")
            End Get
        End Property

        ''' <summary>
        ''' Returns Nothing rather than an empty list, so code that walks the foreign keys must test
        ''' for Nothing first.
        ''' </summary>
        <Archivable()>
        Public Overrides ReadOnly Property ForeignKeys As List(Of ForeignKey)
            Get
                Return Nothing
            End Get
        End Property

#End Region

#Region " FileTypeId "

        Private _FileTypeId As Integer

        <Archivable()>
        <ArchivableColumnProperties("FileTypeId", "c1", "INTEGER", "bigint", "", False, "File type identifier")>
        Public Property FileTypeId() As Integer
            Get
                Return _FileTypeId
            End Get
            Set(ByVal value As Integer)
                _FileTypeId = value
            End Set
        End Property

#End Region

#Region " Name "

        Public Const NameMaxLength As Integer = 255

        Private _Name As String

        ''' <summary>
        ''' The 255 in both column type spellings matches NameMaxLength; the setter stores any
        ''' string, including Nothing, without checking its length.
        ''' </summary>
        <Archivable()>
        <ArchivableColumnProperties("Name", "c2", "NATIONAL CHARACTER VARYING(255)", "nvarchar(255)", "", False, "File type name")>
        Public Property Name() As String
            Get
                Return _Name
            End Get
            Set(ByVal value As String)
                _Name = value
            End Set
        End Property

#End Region

#Region "Load all"

        ''' <summary>
        ''' Checks the provider before loading anything. It then turns each model file type into an
        ''' archiving FileType keyed by its FileTypeId; an empty model list yields an empty
        ''' dictionary.
        ''' </summary>
        Public Shared Function LoadAll(provider As Provider) As GartaNiaDictionary(Of Integer, FileType)
            Dim result As New GartaNiaDictionary(Of Integer, FileType)

            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Dim list As GartaNiaObjectList(Of Model.FileType) = Model.FileType.LoadAll(provider)
            For Each item As Model.FileType In list
                result.Add(item.FileTypeId, New FileType(provider, item))
            Next
            Return result
        End Function

#End Region

    End Class
End Namespace
