' Stores and loads the links between a document format and its file extensions through SQL Server
' stored procedures. Save and Delete each act on one (format id, extension id) pair over a fresh
' connection. LoadByFormat follows the reader pattern of the DocumentFormat provider: a helper
' returns a reader bound to its connection, and a nested wrapper resolves column ordinals.
' FillProperties then builds a DocumentExtension for each row and attaches it to a new link
' object. SaveListByFormat makes the stored set of links for a format match a given list by saving
' every listed pair and then deleting stored pairs missing from it.
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Providers.Database
Public Class DocumentFormatExtension
    Inherits Providers.DocumentFormatExtension

    Public Sub New(ByVal provider As Database.Provider)
        MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Returns the inherited Provider typed as Database.Provider, the type the constructor accepts,
    ''' so ConnectionString and the sibling providers can be reached.
    ''' </summary>
    Private ReadOnly Property DatabaseProvider As Database.Provider
        Get
            Return Provider
        End Get
    End Property


    ''' <summary>
    ''' Removes one format/extension pair; the procedure alone decides what happens when the pair
    ''' does not exist.
    ''' </summary>
    Public Overrides Sub Delete(ByVal documentFormatId As Integer, ByVal documentExtensionId As Integer)
        Dim cn As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
        Dim cmd As New Microsoft.Data.SqlClient.SqlCommand("DocumentFormatExtension_Delete", cn)

        Try
            cmd.Parameters.Add("@DocumentFormatId", SqlDbType.Int).Value = documentFormatId
            cmd.Parameters.Add("@DocumentExtensionId", SqlDbType.Int).Value = documentExtensionId
            cmd.CommandType = CommandType.StoredProcedure

            cn.Open()
            cmd.ExecuteNonQuery()
        Finally
            cn.Close()
        End Try
    End Sub

    ''' <summary>
    ''' SaveListByFormat calls this for every listed pair, including pairs that are already stored.
    ''' </summary>
    Public Overrides Sub Save(ByVal documentFormatId As Integer, ByVal documentExtensionId As Integer)
        Dim cn As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
        Dim cmd As New Microsoft.Data.SqlClient.SqlCommand("DocumentFormatExtension_Save", cn)

        Try
            cmd.Parameters.Add("@DocumentFormatId", SqlDbType.Int).Value = documentFormatId
            cmd.Parameters.Add("@DocumentExtensionId", SqlDbType.Int).Value = documentExtensionId
            cmd.CommandType = CommandType.StoredProcedure

            cn.Open()
            cmd.ExecuteNonQuery()
        Finally
            cn.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Saves first, then deletes. Example: stored {1,2}, new {2,3} gives Save(2), Save(3), then
    ''' Delete(1), leaving {2,3}. Each call uses its own connection with no enclosing transaction,
    ''' so an exception partway leaves the earlier calls applied. An unknown format id leaves the
    ''' old list empty, so only saves run.
    ''' </summary>
    Public Overrides Sub SaveListByFormat(ByVal documentFormatId As Integer, ByVal documentFormatExtensionList As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.DocumentFormatExtension))
        Dim oldExtensionList As New GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.DocumentFormatExtension)

        Dim allExtensionsList = GartaNia.Fundamentals.Model.DocumentExtension.LoadAll(DatabaseProvider)
        Dim df = DatabaseProvider.DocumentFormat.LoadById(documentFormatId)

        ' LoadByFormat dereferences its argument, so it is called only for a format that was
        ' found.
        If df IsNot Nothing Then
            oldExtensionList = DatabaseProvider.DocumentFormatExtension.LoadByFormat(df)
        End If

        For Each documentFormatExtension In documentFormatExtensionList
            DatabaseProvider.DocumentFormatExtension.Save(documentFormatId, documentFormatExtension.Extension.DocumentExtensionId)
        Next

        For Each documentFormatExtension In oldExtensionList
            Dim documentExtensionId = documentFormatExtension.Extension.DocumentExtensionId
            ' Pairs are matched only by DocumentExtensionId; other fields of the link objects are
            ' not compared.
            If ExistsDocumentFormatExtension(documentFormatExtensionList, documentExtensionId) = False Then
                DatabaseProvider.DocumentFormatExtension.Delete(documentFormatId, documentExtensionId)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Diffs by walking every known extension id. An id only in the old list is deleted, an id only
    ''' in the new list is saved, and an id in both or neither is left alone. Example: old {1,2},
    ''' new {2,3}, all {1,2,3} gives Delete(1) and Save(3). Ids missing from allExtensionsList are
    ''' ignored. A single Nothing list counts as empty through the lookup helper.
    ''' </summary>
    Private Sub CompareSaveListLabelItem(ByVal oldDocumentFormatExtensionList As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.DocumentFormatExtension),
                                         ByVal newDocumentFormatExtensionList As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.DocumentFormatExtension),
                                         ByVal allExtensionsList As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.DocumentExtension),
                                         ByVal documentFormatId As Integer)
        'Init check
        If oldDocumentFormatExtensionList Is Nothing And newDocumentFormatExtensionList Is Nothing Then Return

        For Each extension In allExtensionsList
            Dim extensionId = extension.DocumentExtensionId

            Dim oldDocumentFormatExtension = GetDocumentFormatExtensionById(oldDocumentFormatExtensionList, extensionId)
            Dim newDocumentFormatExtension = GetDocumentFormatExtensionById(newDocumentFormatExtensionList, extensionId)

            Dim oldDocumentFormatExtensionExists = oldDocumentFormatExtension IsNot Nothing
            Dim newDocumentFormatExtensionExists = newDocumentFormatExtension IsNot Nothing

            If oldDocumentFormatExtensionExists And (Not newDocumentFormatExtensionExists) Then
                DatabaseProvider.DocumentFormatExtension.Delete(documentFormatId, oldDocumentFormatExtension.Extension.DocumentExtensionId)
            ElseIf (Not oldDocumentFormatExtensionExists) And newDocumentFormatExtensionExists Then
                DatabaseProvider.DocumentFormatExtension.Save(documentFormatId, newDocumentFormatExtension.Extension.DocumentExtensionId)
            End If
        Next
    End Sub
    ''' <summary>
    ''' A Nothing or empty list gives False. Each call is a linear scan, so the delete pass in
    ''' SaveListByFormat costs old count times new count.
    ''' </summary>
    Private Function ExistsDocumentFormatExtension(ByVal documentFormatExtensionList As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.DocumentFormatExtension),
                                                   ByVal documentExtensionId As Integer) As Boolean
        If documentFormatExtensionList Is Nothing OrElse documentFormatExtensionList.Count = 0 Then Return False

        For Each documentFormatExtension In documentFormatExtensionList
            If documentFormatExtension.Extension.DocumentExtensionId = documentExtensionId Then Return True
        Next

        Return False
    End Function
    ''' <summary>
    ''' Returns the first entry with the id, so later duplicates are never seen; a Nothing or empty
    ''' list gives Nothing.
    ''' </summary>
    Private Function GetDocumentFormatExtensionById(ByVal documentFormatExtensionList As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.DocumentFormatExtension),
                                                    ByVal documentExtensionId As Integer) As GartaNia.Fundamentals.Model.DocumentFormatExtension
        If documentFormatExtensionList Is Nothing OrElse documentFormatExtensionList.Count = 0 Then Return Nothing

        For Each documentFormatExtension In documentFormatExtensionList
            If documentFormatExtension.Extension.DocumentExtensionId = documentExtensionId Then Return documentFormatExtension
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' format must not be Nothing, since its DocumentFormatId is read first. Each row becomes a new
    ''' link object built with this same format instance, and no rows gives an empty list.
    ''' </summary>
    Public Overrides Function LoadByFormat(format As GartaNia.Fundamentals.Model.DocumentFormat) As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.DocumentFormatExtension)
        Dim list As New GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.DocumentFormatExtension)

        Dim dr As DocumentFormatExtensionLoadByFormat = Nothing
        Try
            dr = New DocumentFormatExtensionLoadByFormat(DocumentFormatExtensionLoadByFormat_DR(format.DocumentFormatId))

            Do While dr.Read
                Dim ObjectData As New GartaNia.Fundamentals.Model.DocumentFormatExtension(DatabaseProvider, format)
                FillProperties(ObjectData, dr)

                list.Add(ObjectData)
            Loop
        Finally
            If dr IsNot Nothing Then
                dr.Close()
            End If
        End Try

        Return list
    End Function
    ''' <summary>
    ''' Builds a fresh DocumentExtension for every row, so two formats that share an extension get
    ''' separate instances. The UseInIndexing column maps to IndexThisExtension.
    ''' </summary>
    Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.DocumentFormatExtension, ByVal dr As DocumentFormatExtensionLoadByFormat)
        Dim docExt As New GartaNia.Fundamentals.Model.DocumentExtension(DatabaseProvider)
        docExt.DocumentExtensionId = dr.ExtensionId
        docExt.Extension = dr.Extension
        docExt.DisplayName = dr.DisplayName
        docExt.IndexThisExtension = dr.UseInIndexing

        ObjectData.Extension = docExt
    End Sub
    ''' <summary>
    ''' Same ownership rule as the read helpers in the DocumentFormat provider: the open connection
    ''' passes to the reader through CloseConnection, and it is closed here only when ExecuteReader
    ''' throws.
    ''' </summary>
    Private Function DocumentFormatExtensionLoadByFormat_DR(ByVal documentFormatId As Integer) As Microsoft.Data.SqlClient.SqlDataReader

        Dim cn As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
        Dim cmd As New Microsoft.Data.SqlClient.SqlCommand("DocumentFormatExtension_LoadByFormat", cn)
        cmd.Parameters.Add("@DocumentFormatId", SqlDbType.Int).Value = documentFormatId
        cmd.CommandType = CommandType.StoredProcedure

        cn.Open()
        Try
            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
        Catch
            cn.Close()
            Throw
        End Try
    End Function
    ''' <summary>
    ''' The fields hold column ordinals resolved by name in GetOrdinal;
    ''' DocumentFormatExtension_LoadByFormat must return all four columns, or GetOrdinal throws
    ''' IndexOutOfRangeException.
    ''' </summary>
    Private Class DocumentFormatExtensionLoadByFormat
        Inherits Database.Provider.StoredProcedureWrapperBase

        Private _ExtensionId As Integer
        Private _Extension As Integer
        Private _DisplayName As Integer
        Private _UseInIndexing As Integer

        Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
            MyBase.New(dataReader)
        End Sub

        Protected Overrides Sub GetOrdinal()
            _ExtensionId = GartaNiaDB.SQLDataReader.GetOrdinal("ExtensionId")
            _Extension = GartaNiaDB.SQLDataReader.GetOrdinal("Extension")
            _DisplayName = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayName")
            _UseInIndexing = GartaNiaDB.SQLDataReader.GetOrdinal("UseInIndexing")
        End Sub

        Public ReadOnly Property ExtensionId As Integer
            Get
                Return GartaNiaDB.GetInteger(_ExtensionId)
            End Get
        End Property

        Public ReadOnly Property Extension As String
            Get
                Return GartaNiaDB.GetString(_Extension)
            End Get
        End Property

        Public ReadOnly Property DisplayName As String
            Get
                Return GartaNiaDB.GetString(_DisplayName)
            End Get
        End Property

        Public ReadOnly Property UseInIndexing As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_UseInIndexing)
            End Get
        End Property
    End Class
End Class
End Namespace
