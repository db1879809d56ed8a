' Loads and saves the license price settings in SQL Server through the Price_LoadPrices and
' Price_Save stored procedures. LoadPrices gets an open reader from LoadPrices_DR, wraps it in
' Price_LoadPrices and maps the first row onto a new LicenseManager Price. Save sends the id and
' the four prices back and returns the procedure's RETURN value. Each call opens its own
' connection from the provider's connection string.
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.LicenseManager
Imports GartaNiaDB

Namespace Model.Providers.Database
    Public Class Price
        Inherits Providers.Price


        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Casts the base Provider to this namespace's Provider to reach ConnectionString;
        ''' DirectCast throws InvalidCastException for any other provider type.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider() As Provider
            Get
                Return DirectCast(Provider, Provider)
            End Get
        End Property

        ''' <summary>
        ''' Reads only the first row of Price_LoadPrices, so at most one price record is used. With
        ''' no rows it returns Nothing rather than a default Price.
        ''' </summary>
        Public Overrides Function LoadPrices() As GartaNia.Fundamentals.Model.LicenseManager.Price
            Dim result As GartaNia.Fundamentals.Model.LicenseManager.Price = Nothing
            'Load object data
            Dim dr As Price_LoadPrices = Nothing
            Try
                dr = New Price.Price_LoadPrices(LoadPrices_DR())
                If dr.Read Then
                    result = New GartaNia.Fundamentals.Model.LicenseManager.Price(DatabaseProvider)
                    FillProperties(result, dr)
                End If
            Finally
                ' dr is still Nothing if LoadPrices_DR or the wrapper constructor threw, so Close
                ' is skipped in that case.
                If Not dr Is Nothing Then
                    dr.Close()
                End If
            End Try

            'Return
            Return result
        End Function
        ''' <summary>
        ''' Copies the id and the four per-unit prices; every value comes from the row, with no
        ''' defaults applied.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.LicenseManager.Price, ByVal dr As Price_LoadPrices)
            With ObjectData
                .PriceId = dr.ID()
                .PricePerUser = dr.PricePerUser()
                .PricePerOutlookUser = dr.PricePerOutlookUser()
                .PricePerMobileUser = dr.PricePerMobileUser()
                .PricePerGBDocument = dr.PricePerGBDocument()
            End With
        End Sub
        ''' <summary>
        ''' Returns the executed reader opened with CommandBehavior.CloseConnection, so closing that
        ''' reader in LoadPrices is what closes this connection; the caller owns the reader.
        ''' </summary>
        Private Function LoadPrices_DR() As Microsoft.Data.SqlClient.SqlDataReader

            ' declare database connection
            Dim conn As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)

            ' create sql strored procedure command object
            Dim sqlStmd As New Microsoft.Data.SqlClient.SqlCommand("Price_LoadPrices", conn)

            ' set command type 
            sqlStmd.CommandType = CommandType.StoredProcedure

            ' open database connection
            conn.Open()

            'Execute command
            LoadPrices_DR = sqlStmd.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        Public Overrides Function Save(price As GartaNia.Fundamentals.Model.LicenseManager.Price) As Integer

            ' declare database connection
            Dim conn As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)

            ' create sql strored procedure command object
            Dim sqlStmd As New Microsoft.Data.SqlClient.SqlCommand("Price_Save", conn)

            Try
                ' create sql consstraint parameters for storing output id
                With price

                    sqlStmd.Parameters.Add("@ID", SqlDbType.Int).Value = .PriceId

                    sqlStmd.Parameters.Add("@PricePerUser", SqlDbType.Money).Value = .PricePerUser
                    sqlStmd.Parameters.Add("@PricePerOutlookUser", SqlDbType.Money).Value = .PricePerOutlookUser
                    sqlStmd.Parameters.Add("@PricePerMobileUser", SqlDbType.Money).Value = .PricePerMobileUser
                    sqlStmd.Parameters.Add("@PricePerGBDocument", SqlDbType.Money).Value = .PricePerGBDocument

                End With

                sqlStmd.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

                ' set command type 
                sqlStmd.CommandType = CommandType.StoredProcedure

                ' open database connection
                conn.Open()

                ' execute command
                sqlStmd.ExecuteNonQuery()

                ' return output id
                Return CType(sqlStmd.Parameters("@ReturnId").Value, Integer)
            Finally

                ' close database connection
                conn.Close()
            End Try

        End Function

        ''' <summary>
        ''' Typed reader over Price_LoadPrices; its Integer fields are column ordinals found by name
        ''' in GetOrdinal, not price values.
        ''' </summary>
        Private Class Price_LoadPrices
            Inherits Provider.StoredProcedureWrapperBase

            Private _ID As Integer
            Private _PricePerUser As Integer
            Private _PricePerOutlookUser As Integer
            Private _PricePerMobileUser As Integer
            Private _PricePerGBDocument As Integer

            Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Protected Overrides Sub GetOrdinal()
                _ID = SQLDataReader.GetOrdinal("ID")
                _PricePerUser = SQLDataReader.GetOrdinal("PricePerUser")
                _PricePerOutlookUser = SQLDataReader.GetOrdinal("PricePerOutlookUser")
                _PricePerMobileUser = SQLDataReader.GetOrdinal("PricePerMobileUser")
                _PricePerGBDocument = SQLDataReader.GetOrdinal("PricePerGBDocument")

            End Sub

            Public ReadOnly Property ID() As Integer
                Get
                    Return GetInteger(_ID)
                End Get
            End Property

            ''' <summary>
            ''' The column is read through GetDouble and converted with CDec, so a stored 12.5 comes
            ''' back as the Decimal 12.5. The other three price getters follow the same path.
            ''' </summary>
            Public ReadOnly Property PricePerUser() As Decimal
                Get
                    Return CDec(GetDouble(_PricePerUser))
                End Get
            End Property
            Public ReadOnly Property PricePerOutlookUser() As Decimal
                Get
                    Return CDec(GetDouble(_PricePerOutlookUser))
                End Get
            End Property
            Public ReadOnly Property PricePerMobileUser() As Decimal
                Get
                    Return CDec(GetDouble(_PricePerMobileUser))
                End Get
            End Property
            Public ReadOnly Property PricePerGBDocument() As Decimal
                Get
                    Return CDec(GetDouble(_PricePerGBDocument))
                End Get
            End Property

        End Class
    End Class
End Namespace
