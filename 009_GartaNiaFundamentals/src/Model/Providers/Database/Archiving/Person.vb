' Loads archive copies of person records in batches from the database. LoadNext asks
' CompanyLoadAll_DR for a reader over the Contact_LoadNext stored procedure and wraps it in the
' nested PersonLoadAll class, which maps column names to positions and exposes each column as a
' typed property. Each row then goes to FillProperties, which copies the values into a new
' Model.Archiving.Person and, when a shared custom field list is set, fills its custom field
' dictionary. The reader owns the connection, so closing it in LoadNext's Finally block is part of
' the required call order.
Namespace Model.Providers.Database.Archiving
    Public Class Person
        Inherits GartaNia.Fundamentals.Model.Providers.Archiving.Person
        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

#Region " Private Methods and Properties "
        ''' <summary>
        ''' Exposes the base class's Provider as this namespace's Provider type so its
        ''' ConnectionString can be read; DirectCast throws InvalidCastException if the base
        ''' Provider is of another type.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider As Provider
            Get
                Return DirectCast(Provider, Provider)
            End Get
        End Property

        ''' <summary>
        ''' Builds and runs the Contact_LoadNext call for person-table rows from startId onward and
        ''' returns an open reader. CommandBehavior.CloseConnection ties the connection's life to
        ''' the reader, so the caller owns the returned reader and must close it.
        ''' </summary>
        Private Function CompanyLoadAll_DR(ByVal startId As Integer) As Microsoft.Data.SqlClient.SqlDataReader
            Dim connection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As New Microsoft.Data.SqlClient.SqlCommand("Contact_LoadNext", connection)

            command.Parameters.Add("@tableId", SqlDbType.Int).Value = Enums.TableId.PersonTable
            command.Parameters.Add("@startId", SqlDbType.Int).Value = startId

            command.CommandType = CommandType.StoredProcedure
            ' SqlCommand timeouts are in seconds: 10 * 60 gives 600 seconds, ten minutes, instead
            ' of the default 30 seconds.
            command.CommandTimeout = 10 * 60

            Try
                connection.Open()
                Return command.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                command.Dispose()
                connection.Dispose()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Copies the reader's current row into an archive person, so the reader must already be on
        ''' a row after a Read that returned True.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.Archiving.Person, ByVal dr As PersonLoadAll)
            With ObjectData
                .PersonId = dr.PersonId
                .DisplayName = dr.DisplayName
                .FirstName = dr.FirstName
                .LastName = dr.LastName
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
                .CPR = dr.CPR

                ' Custom fields are filled only when the shared list is set; otherwise
                ' CustomFieldDictionary keeps whatever it held. A new FieldExtractor is built for
                ' each person, for that person's id, the contact person table and the current
                ' culture's name.
                If Model.Archiving.Person.CustomFieldSharedList IsNot Nothing Then
                    Dim fldExt As New FieldExtractor(Provider, dr.PersonId, Enums.TableId.ContactPersonTable, Globalization.CultureInfo.CurrentCulture.Name, True, False, Model.Archiving.Person.CustomFieldSharedList)
                    .CustomFieldDictionary = New Dictionary(Of Model.MetaForms.Field, String)
                    ' Walks the shared list from its last index down to 0, so with three fields x
                    ' takes 2, 1, 0; each field becomes one key, and Dictionary.Add throws
                    ' ArgumentException if the same Field occurs twice in the list.
                    For x As Integer = Model.Archiving.Person.CustomFieldSharedList.Count - 1 To 0 Step -1
                        Dim Fld As GartaNia.Fundamentals.Model.MetaForms.Field = Model.Archiving.Person.CustomFieldSharedList(x)
                        Dim customValue As String = fldExt.GetCustomFieldValue(Fld.Name)
                        .CustomFieldDictionary.Add(Fld, customValue)
                    Next
                End If
            End With

        End Sub

#End Region

        ''' <summary>
        ''' Retrives the next x entities that has an entity_key higher than the provided start key
        ''' </summary>
        Public Overrides Function LoadNext(ByVal startId As Integer) As GartaNiaDictionary(Of Integer, Model.Archiving.Person)
            ' If the procedure returns no rows the loop never runs and this empty dictionary is
            ' returned.
            Dim list As New GartaNiaDictionary(Of Integer, Model.Archiving.Person)
            Dim archPerson As Model.Archiving.Person
            Dim dr As PersonLoadAll = Nothing
            Try
                ' If CompanyLoadAll_DR throws, dr stays Nothing, the Finally block skips Close and
                ' the exception reaches the caller.
                dr = New PersonLoadAll(CompanyLoadAll_DR(startId))
                While dr.Read
                    ' Every row gets its own new Person on the same provider; LoadMetaFields runs
                    ' on it before FillProperties copies the row in.
                    archPerson = New Model.Archiving.Person(DatabaseProvider)
                    archPerson.LoadMetaFields()
                    FillProperties(archPerson, dr)
                    ' The key is PersonId, which the wrapper reads from the ContactId column.
                    list.Add(archPerson.PersonId, archPerson)
                End While
            Finally
                If dr IsNot Nothing Then
                    ' Close runs whether the loop finishes or a row throws, so the reader is not
                    ' left open.
                    dr.Close()
                End If
            End Try
            Return list
        End Function

#Region " DataReader "
        ''' <summary>
        ''' Typed view over the Contact_LoadNext result. GetOrdinal stores each named column's
        ''' position in a private field, and each read-only property reads the current row at that
        ''' position through GartaNiaDB's typed getters.
        ''' </summary>
        Private Class PersonLoadAll
            Inherits Provider.StoredProcedureWrapperBase
            '***********************************************************************************
            ' This class represents a strongly typed DataReader for the [Contact_LoadNext] stored procedure.
            '************************************************************************************
            Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Columns are found by name, so their order in the result does not matter, but
            ''' SqlDataReader.GetOrdinal throws IndexOutOfRangeException for a missing name.
            ''' PersonId maps to the ContactId column.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _PersonId = GartaNiaDB.SQLDataReader.GetOrdinal("ContactId")
                _DisplayName = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayName")
                _FirstName = GartaNiaDB.SQLDataReader.GetOrdinal("FirstName")
                _LastName = GartaNiaDB.SQLDataReader.GetOrdinal("LastName")
                _UrlAddress = GartaNiaDB.SQLDataReader.GetOrdinal("UrlAddress")
                _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
                _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
                _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
                _Account = GartaNiaDB.SQLDataReader.GetOrdinal("Account")
                _Email = GartaNiaDB.SQLDataReader.GetOrdinal("Email")
                _Street = GartaNiaDB.SQLDataReader.GetOrdinal("Street")
                _ZipCode = GartaNiaDB.SQLDataReader.GetOrdinal("ZipCode")
                _City = GartaNiaDB.SQLDataReader.GetOrdinal("City")
                _Region = GartaNiaDB.SQLDataReader.GetOrdinal("Region")
                _Country = GartaNiaDB.SQLDataReader.GetOrdinal("Country")
                _CPR = GartaNiaDB.SQLDataReader.GetOrdinal("CPR")
            End Sub

            ''' <summary>
            ''' Holds a column position, not a value; every Integer field below follows the same
            ''' pattern.
            ''' </summary>
            Private _PersonId As Integer
            Public ReadOnly Property PersonId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PersonId)
                End Get
            End Property

            Private _DisplayName As Integer
            Public ReadOnly Property DisplayName() As String
                Get
                    Return GartaNiaDB.GetString(_DisplayName)
                End Get
            End Property

            Private _FirstName As Integer
            Public ReadOnly Property FirstName() As String
                Get
                    Return GartaNiaDB.GetString(_FirstName)
                End Get
            End Property

            Private _LastName As Integer
            Public ReadOnly Property LastName() As String
                Get
                    Return GartaNiaDB.GetString(_LastName)
                End Get
            End Property

            Private _UrlAddress As Integer
            Public ReadOnly Property UrlAddress() As String
                Get
                    Return GartaNiaDB.GetString(_UrlAddress)
                End Get
            End Property

            Private _Created As Integer
            Public ReadOnly Property Created() As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_Created)
                End Get
            End Property

            Private _CreatedBy As Integer
            Public ReadOnly Property CreatedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CreatedBy)
                End Get
            End Property

            Private _LastEdited As Integer
            Public ReadOnly Property LastEdited() As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_LastEdited)
                End Get
            End Property

            Private _LastEditedBy As Integer
            Public ReadOnly Property LastEditedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LastEditedBy)
                End Get
            End Property

            Private _Account As Integer
            Public ReadOnly Property Account() As String
                Get
                    Return GartaNiaDB.GetString(_Account)
                End Get
            End Property

            Private _Email As Integer
            Public ReadOnly Property Email() As String
                Get
                    Return GartaNiaDB.GetString(_Email)
                End Get
            End Property

            Private _Street As Integer
            Public ReadOnly Property Street() As String
                Get
                    Return GartaNiaDB.GetString(_Street)
                End Get
            End Property

            Private _ZipCode As Integer
            Public ReadOnly Property ZipCode() As String
                Get
                    Return GartaNiaDB.GetString(_ZipCode)
                End Get
            End Property

            Private _City As Integer
            Public ReadOnly Property City() As String
                Get
                    Return GartaNiaDB.GetString(_City)
                End Get
            End Property

            Private _Region As Integer
            Public ReadOnly Property Region() As String
                Get
                    Return GartaNiaDB.GetString(_Region)
                End Get
            End Property

            Private _Country As Integer
            Public ReadOnly Property Country() As String
                Get
                    Return GartaNiaDB.GetString(_Country)
                End Get
            End Property

            Private _CPR As Integer
            Public ReadOnly Property CPR() As String
                Get
                    Return GartaNiaDB.GetString(_CPR)
                End Get
            End Property

        End Class

#End Region

    End Class

End Namespace
