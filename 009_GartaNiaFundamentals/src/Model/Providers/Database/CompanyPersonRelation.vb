' Loads company-person relation records from SQL Server through stored procedures and maps each
' row onto the address-book CompanyPersonRelation model. Each lookup, by person or by company, has
' three parts. A private method opens a connection and returns a reader. A nested wrapper class
' resolves column ordinals and exposes typed values. A public method loops over the wrapper, fills
' one new model object per row through FillProperties, and closes the reader in its Finally block.
' Readers are opened with CommandBehavior.CloseConnection so that closing the reader also closes
' its connection. A separate method returns a single text value for a person's primary company.
Imports GartaNia.Fundamentals.Model.AddressBook
Imports Microsoft.Data.SqlClient
Imports System.CodeDom
Imports GartaNiaDB
Imports System.Data

Namespace Model.Providers.Database
	Public Class CompanyPersonRelation
        Inherits Fundamentals.Model.Providers.AddressBook.CompanyPersonRelation

        Public Sub New(provider As Fundamentals.Model.Providers.Database.Provider)
            MyBase.New(provider)
        End Sub


        ''' <summary>
        ''' Casts the inherited Provider to the database provider type so that ConnectionString can
        ''' be reached. CType throws InvalidCastException if Provider holds some other provider
        ''' type.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider() As Fundamentals.Model.Providers.Database.Provider
            Get
                Return CType(Provider, Fundamentals.Model.Providers.Database.Provider)
            End Get
        End Property

        ''' <summary>
        ''' Returns an empty list, not Nothing, when the procedure yields no rows. Rows are added in
        ''' the order the reader returns them.
        ''' </summary>
        Public Overrides Function LoadCompanyPersonRelationsByPersonId(personId As Integer) As GartaNiaObjectList(Of Fundamentals.Model.AddressBook.CompanyPersonRelation)

            Dim list As New GartaNiaObjectList(Of Fundamentals.Model.AddressBook.CompanyPersonRelation)
            ' Starts as Nothing so the Finally block skips Close when opening the connection or
            ' executing the command throws before a wrapper exists.
            Dim reader As LoadByPersonId = Nothing

            Try
                reader = New LoadByPersonId(LoadByPersonId_DR(personId))

                While reader.Read
                    ' Each row gets its own model instance bound to the same database provider, so
                    ' later operations on that object go through this provider.
                    Dim ObjectData As New Fundamentals.Model.AddressBook.CompanyPersonRelation(DatabaseProvider)
                    FillProperties(ObjectData, reader)
                    list.Add(ObjectData)
                End While
            Finally
                If Not reader Is Nothing Then reader.Close()
            End Try

            Return list

        End Function

        ''' <summary>
        ''' Both wrapper types expose the same five properties but share no common type that
        ''' declares them, so this overload and its twin below are chosen by the wrapper's static
        ''' type.
        ''' </summary>
        Private Sub FillProperties(ObjectData As Fundamentals.Model.AddressBook.CompanyPersonRelation, dr As LoadByPersonId)
            ObjectData.PersonId = dr.PersonId
            ObjectData.CompanyId = dr.CompanyId
            ObjectData.ContactPositionId = dr.ContactPositionId
            ObjectData.IsPrimaryCompany = dr.IsPrimaryCompany
            ObjectData.IsPrimaryPerson = dr.IsPrimaryPerson
        End Sub

        ''' <summary>
        ''' Maps the result columns of Contact_LoadCompanyPersonRelationsByPersonId. Ordinals are
        ''' looked up by column name in GetOrdinal, and each property then reads by position through
        ''' the base class's GetInteger or GetBoolean.
        ''' </summary>
        Private Class LoadByPersonId
            Inherits Fundamentals.Model.Providers.Database.Provider.StoredProcedureWrapperBase

            Public Sub New(dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Private _PersonId As Integer
            Private _CompanyId As Integer
            Private _ContactPositionId As Integer
            ''' <summary>
            ''' These two fields hold column positions, not flag values, which is why they are
            ''' Integer while the matching properties return Boolean.
            ''' </summary>
            Private _IsPrimaryPerson As Integer
            Private _IsPrimaryCompany As Integer


            ''' <summary>
            ''' GetOrdinal on the data reader throws IndexOutOfRangeException if the procedure's
            ''' result set lacks any of these column names, so renaming a column in the procedure
            ''' breaks this mapping.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _PersonId = SQLDataReader.GetOrdinal("PersonId")
                _CompanyId = SQLDataReader.GetOrdinal("CompanyId")
                _ContactPositionId = SQLDataReader.GetOrdinal("ContactPositionId")
                _IsPrimaryPerson = SQLDataReader.GetOrdinal("IsPrimaryPerson")
                _IsPrimaryCompany = SQLDataReader.GetOrdinal("IsPrimaryCompany")
            End Sub


            Public ReadOnly Property PersonId() As Integer
                Get
                    Return GetInteger(_PersonId)
                End Get
            End Property
            Public ReadOnly Property CompanyId() As Integer
                Get
                    Return GetInteger(_CompanyId)
                End Get
            End Property
            Public ReadOnly Property ContactPositionId() As Integer
                Get
                    Return GetInteger(_ContactPositionId)
                End Get
            End Property
            Public ReadOnly Property IsPrimaryPerson() As Boolean
                Get
                    Return GetBoolean(_IsPrimaryPerson)
                End Get
            End Property
            Public ReadOnly Property IsPrimaryCompany() As Boolean
                Get
                    Return GetBoolean(_IsPrimaryCompany)
                End Get
            End Property

        End Class


        ''' <summary>
        ''' The connection is not closed here. CloseConnection hands its lifetime to the returned
        ''' reader, which the caller closes in its Finally block.
        ''' </summary>
        Private Function LoadByPersonId_DR(personId As Integer) As SqlDataReader
            Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As New SqlCommand("Contact_LoadCompanyPersonRelationsByPersonId", conn)

            ' The parameter name must match the stored procedure's declared parameter. The value
            ' is sent as SQL int.
            command.Parameters.Add("@personId", SqlDbType.Int).Value = personId
            command.CommandType = CommandType.StoredProcedure

            conn.Open()
            Return command.ExecuteReader(CommandBehavior.CloseConnection)

        End Function

        Public Overrides Function LoadCompanyPersonRelationsByCompanyId(companyId As Integer) As GartaNiaObjectList(Of Fundamentals.Model.AddressBook.CompanyPersonRelation)
            Dim list As New GartaNiaObjectList(Of Fundamentals.Model.AddressBook.CompanyPersonRelation)
            Dim reader As LoadByCompanyId = Nothing

            Try
                reader = New LoadByCompanyId(LoadByCompanyId_DR(companyId))

                While reader.Read
                    Dim ObjectData As New Fundamentals.Model.AddressBook.CompanyPersonRelation(DatabaseProvider)
                    FillProperties(ObjectData, reader)
                    list.Add(ObjectData)
                End While
            Finally
                If Not reader Is Nothing Then reader.Close()
            End Try

            Return list
        End Function

        Private Sub FillProperties(ObjectData As Fundamentals.Model.AddressBook.CompanyPersonRelation, dr As LoadByCompanyId)
            ObjectData.PersonId = dr.PersonId
            ObjectData.CompanyId = dr.CompanyId
            ObjectData.ContactPositionId = dr.ContactPositionId
            ObjectData.IsPrimaryCompany = dr.IsPrimaryCompany
            ObjectData.IsPrimaryPerson = dr.IsPrimaryPerson
        End Sub

        ''' <summary>
        ''' Same column layout as LoadByPersonId, read from the result set of
        ''' Contact_LoadCompanyPersonRelationsByCompanyId.
        ''' </summary>
        Private Class LoadByCompanyId
            Inherits Fundamentals.Model.Providers.Database.Provider.StoredProcedureWrapperBase

            Public Sub New(dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Private _PersonId As Integer
            Private _CompanyId As Integer
            Private _ContactPositionId As Integer
            Private _IsPrimaryPerson As Integer
            Private _IsPrimaryCompany As Integer


            Protected Overrides Sub GetOrdinal()
                _PersonId = SQLDataReader.GetOrdinal("PersonId")
                _CompanyId = SQLDataReader.GetOrdinal("CompanyId")
                _ContactPositionId = SQLDataReader.GetOrdinal("ContactPositionId")
                _IsPrimaryPerson = SQLDataReader.GetOrdinal("IsPrimaryPerson")
                _IsPrimaryCompany = SQLDataReader.GetOrdinal("IsPrimaryCompany")
            End Sub


            Public ReadOnly Property PersonId() As Integer
                Get
                    Return GetInteger(_PersonId)
                End Get
            End Property
            Public ReadOnly Property CompanyId() As Integer
                Get
                    Return GetInteger(_CompanyId)
                End Get
            End Property
            Public ReadOnly Property ContactPositionId() As Integer
                Get
                    Return GetInteger(_ContactPositionId)
                End Get
            End Property
            Public ReadOnly Property IsPrimaryPerson() As Boolean
                Get
                    Return GetBoolean(_IsPrimaryPerson)
                End Get
            End Property
            Public ReadOnly Property IsPrimaryCompany() As Boolean
                Get
                    Return GetBoolean(_IsPrimaryCompany)
                End Get
            End Property

        End Class


        Private Function LoadByCompanyId_DR(company As Integer) As SqlDataReader
            Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As New SqlCommand("Contact_LoadCompanyPersonRelationsByCompanyId", conn)

            command.Parameters.Add("@CompanyId", SqlDbType.Int).Value = company
            command.CommandType = CommandType.StoredProcedure

            conn.Open()
            Return command.ExecuteReader(CommandBehavior.CloseConnection)
        End Function


        ''' <summary>
        ''' Returns Nothing when the procedure yields no row, and otherwise the first column of the
        ''' first row as text. Any further rows or columns are ignored.
        ''' </summary>
        Public Overrides Function GetPrimaryCompanyRelationName(personId As Integer) As String
            Dim ReturnValue As String = Nothing

            Dim Conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim Command As New SqlCommand("Contact_GetPrimaryCompanyRelationName", Conn)

            Command.Parameters.Add("@personId", SqlDbType.Int).Value = personId
            Command.CommandType = CommandType.StoredProcedure

            Try
                Conn.Open()

                Dim DataReader As SqlDataReader = Command.ExecuteReader(CommandBehavior.CloseConnection)

                If DataReader.Read() Then
                    ' DBNull.Value.ToString returns an empty string, so a row with a NULL value
                    ' yields an empty string rather than Nothing.
                    ReturnValue = DataReader(0).ToString
                End If

            Finally
                ' Closing the connection in Finally releases it whether or not Open or
                ' ExecuteReader succeeded. Calling Close on a connection that never opened does
                ' not throw.
                Conn.Close()
            End Try


            Return ReturnValue
        End Function
    End Class

End Namespace
