' Loads companies for archiving in batches through the Contact_LoadNext stored procedure, passing
' the company table id and a start id. LoadNext opens the reader via CompanyLoadAll_DR and wraps
' it in the nested CompanyLoadAll row view. For each row, it creates a Company, calls
' LoadMetaFields and fills it with FillProperties. FillProperties also builds a per-company
' dictionary of custom field values when the shared CustomFieldSharedList is set. Results are
' keyed by company id.
Imports GartaNia.Fundamentals.Model.Archiving
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Interfaces
Imports SqlClient = Microsoft.Data.SqlClient

Namespace Model.Providers.Database.Archiving
    Public Class Company
        Inherits Model.Providers.Archiving.Company

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Private ReadOnly Property DatabaseProvider As Provider
            Get
                Return Provider
            End Get
        End Property

        ''' <summary>
        ''' Sets CommandTimeout to 600 seconds instead of the SqlCommand default of 30. Open sits
        ''' inside the Try here, so a failed Open also disposes the connection before rethrowing. On
        ''' success, the returned reader owns the connection through CloseConnection.
        ''' </summary>
        Private Function CompanyLoadAll_DR(ByVal startId As Integer) As SqlClient.SqlDataReader
            Dim conn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim comm As New SqlClient.SqlCommand("Contact_LoadNext", conn)

            ' Contact_LoadNext takes a table id as well as a start id, and this provider always
            ' passes TableId.CompanyTable.
            comm.Parameters.Add("@tableId", SqlDbType.Int).Value = TableId.CompanyTable
            comm.Parameters.Add("@startId", SqlDbType.Int).Value = startId
            comm.CommandType = CommandType.StoredProcedure
            comm.CommandTimeout = 600
            Try
                conn.Open()

                Return comm.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                conn.Dispose()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Copies the fixed columns first. Only if the shared CustomFieldSharedList is not Nothing
        ''' does it replace CustomFieldDictionary with a fresh dictionary holding one value per
        ''' listed field; otherwise CustomFieldDictionary is left as it was.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As Model.Archiving.Company, ByVal dr As CompanyLoadAll)
            With ObjectData
                .CompanyId = dr.CompanyId
                .DisplayName = dr.DisplayName
                .UrlAddress = dr.UrlAddress
                .Created = dr.Created
                .CreatedBy = dr.CreatedBy
                .LastEdited = dr.LastEdited
                .LastEditedBy = dr.LastEditedBy
                .Account = dr.Account
                .Email = dr.Email
                .City = dr.City
                .Street = dr.Street
                .ZipCode = dr.ZipCode
                .Region = dr.Region
                .Country = dr.Country


                If Model.Archiving.Company.CustomFieldSharedList IsNot Nothing Then
                    ' One extractor is built per row, for this company id, with the shared field
                    ' list and the current culture's name, for example "en-US".
                    Dim extractor As New FieldExtractor(Me.Provider, dr.CompanyId, TableId.ContactTable, Globalization.CultureInfo.CurrentCulture.Name, True, False, Model.Archiving.Company.CustomFieldSharedList)
                    .CustomFieldDictionary = New Dictionary(Of Fundamentals.Model.MetaForms.Field, String)
                    ' Walks the list from its last index down to 0, so with three fields i takes
                    ' 2, 1, 0. Dictionary.Add throws ArgumentException if the same Field object
                    ' appears twice in the list.
                    For i As Integer = Model.Archiving.Company.CustomFieldSharedList.Count - 1 To 0 Step -1
                        Dim field As GartaNia.Fundamentals.Model.MetaForms.Field = Model.Archiving.Company.CustomFieldSharedList(i)
                        ' Each value is requested from the extractor by the field's Name and
                        ' stored against the Field object itself.
                        Dim innerValue As String = extractor.GetCustomFieldValue(field.Name)
                        .CustomFieldDictionary.Add(field, innerValue)
                    Next
                End If
            End With
        End Sub

        ''' <summary>
        ''' Returns one batch of companies keyed by CompanyId; an empty batch yields an empty
        ''' dictionary, not Nothing. How far the batch reaches from startId is decided by
        ''' Contact_LoadNext.
        ''' </summary>
        Public Overrides Function LoadNext(ByVal startId As Integer) As GartaNiaDictionary(Of Integer, Model.Archiving.Company)
            Dim output As New GartaNiaDictionary(Of Integer, Model.Archiving.Company)
            Dim dr As CompanyLoadAll

            Try
                dr = New CompanyLoadAll(CompanyLoadAll_DR(startId))
                While dr.Read
                    Dim objectData As New Model.Archiving.Company(DatabaseProvider)
                    ' LoadMetaFields runs on each new instance before FillProperties reads the
                    ' shared CustomFieldSharedList.
                    objectData.LoadMetaFields()
                    FillProperties(objectData, dr)
                    output.Add(objectData.CompanyId, objectData)
                End While
            Finally
                ' Closing the wrapper is the only release path for the connection, which
                ' CompanyLoadAll_DR tied to the reader with CloseConnection.
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try
            Return output
        End Function

        ''' <summary>
        ''' Row view over Contact_LoadNext results; its fields hold ordinals resolved in GetOrdinal,
        ''' and the properties read the current row by them.
        ''' </summary>
        Private Class CompanyLoadAll
            Inherits Provider.StoredProcedureWrapperBase

            Public Sub New(ByVal dataReader As SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Private _CompanyId As Integer
            Private _DisplayName As Integer
            Private _UrlAddress As Integer

            Private _Created As Integer
            Private _CreatedBy As Integer
            Private _LastEdited As Integer
            Private _LastEditedBy As Integer

            Private _Account As Integer
            Private _Email As Integer
            Private _Street As Integer
            Private _ZipCode As Integer
            Private _City As Integer
            Private _Region As Integer
            Private _Country As Integer

            Protected Overrides Sub GetOrdinal()
                ' The result column is named ContactId; it is exposed here as CompanyId and
                ' becomes the dictionary key in LoadNext.
                _CompanyId = SQLDataReader.GetOrdinal("ContactId")
                _DisplayName = SQLDataReader.GetOrdinal("DisplayName")
                _UrlAddress = SQLDataReader.GetOrdinal("UrlAddress")
                _Created = SQLDataReader.GetOrdinal("Created")
                _CreatedBy = SQLDataReader.GetOrdinal("CreatedBy")
                _LastEdited = SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = SQLDataReader.GetOrdinal("LastEditedBy")
                _Account = SQLDataReader.GetOrdinal("Account")
                _Email = SQLDataReader.GetOrdinal("Email")
                _Street = SQLDataReader.GetOrdinal("Street")
                _ZipCode = SQLDataReader.GetOrdinal("ZipCode")
                _City = SQLDataReader.GetOrdinal("City")
                _Region = SQLDataReader.GetOrdinal("Region")
                _Country = SQLDataReader.GetOrdinal("Country")
            End Sub

            Public ReadOnly Property CompanyId As Integer
                Get
                    Return GetInteger(_CompanyId)
                End Get
            End Property

            Public ReadOnly Property DisplayName As String
                Get
                    Return GetString(_DisplayName)
                End Get
            End Property

            Public ReadOnly Property UrlAddress As String
                Get
                    Return GetString(_UrlAddress)
                End Get
            End Property

            Public ReadOnly Property Created As DateTime
                Get
                    Return GetDateTime(_Created)
                End Get
            End Property

            Public ReadOnly Property CreatedBy As Integer
                Get
                    Return GetInteger(_CreatedBy)
                End Get
            End Property

            Public ReadOnly Property LastEdited As DateTime
                Get
                    Return GetDateTime(_LastEdited)
                End Get
            End Property

            Public ReadOnly Property LastEditedBy As Integer
                Get
                    Return GetInteger(_LastEditedBy)
                End Get
            End Property

            Public ReadOnly Property Account As String
                Get
                    Return GetString(_Account)
                End Get
            End Property

            Public ReadOnly Property Email As String
                Get
                    Return GetString(_Email)
                End Get
            End Property

            Public ReadOnly Property Street As String
                Get
                    Return GetString(_Street)
                End Get
            End Property

            Public ReadOnly Property ZipCode As String
                Get
                    Return GetString(_ZipCode)
                End Get
            End Property

            Public ReadOnly Property City As String
                Get
                    Return GetString(_City)
                End Get
            End Property

            Public ReadOnly Property Region As String
                Get
                    Return GetString(_Region)
                End Get
            End Property

            Public ReadOnly Property Country As String
                Get
                    Return GetString(_Country)
                End Get
            End Property

        End Class
    End Class
End Namespace
