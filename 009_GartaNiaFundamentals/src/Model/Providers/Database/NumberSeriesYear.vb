' Loads and advances rows keyed by number series and year, each carrying a NextNumber value,
' through SQL Server stored procedures. The two load methods get a SqlDataReader from a private
' _DR helper, wrap it in a column-mapping class, and copy rows into new Model.NumberSeriesYear
' objects through the matching FillProperties overload, closing the wrapper in Finally. The _DR
' helpers open their own connection and hand it to the reader with
' CommandBehavior.CloseConnection, closing it themselves only when ExecuteReader fails.
' IncrementNextNumber runs on a separate connection and returns nothing. Within this class, the
' only way to see the new value is to load the row again.
Imports Microsoft.Data.SqlClient
Imports System.Data
Imports CommonEnums
Imports GartaNia.Fundamentals.Exceptions

Namespace Model.Providers.Database
   ''' <summary>
   ''' Database implementation of the Providers.NumberSeriesYear operations. Each call opens its own
   ''' connection from the provider's ConnectionString.
   ''' </summary>
   Public Class NumberSeriesYear
      Inherits Providers.NumberSeriesYear

      ''' <summary>
      ''' Casts the base Provider to the database Provider to read ConnectionString and to pass the
      ''' provider into new model objects.
      ''' </summary>
      Private ReadOnly Property DatabaseProvider As Provider
         Get
            Return CType(Me.Provider,Provider)
         End Get
      End Property

      Public Sub New(ByVal provider As Provider)
         MyBase.New(provider)
      End Sub

      ''' <summary>
      ''' Returns every year row for one series in the procedure's row order. A series with no rows
      ''' gives an empty list.
      ''' </summary>
      Public Overrides Function LoadByNumberSeries(ByVal numberSeriesId As Integer) As GartaNiaObjectList(Of Model.NumberSeriesYear)
         Dim objects As GartaNiaObjectList(Of Model.NumberSeriesYear) = New GartaNiaObjectList(Of Model.NumberSeriesYear)
         Dim dr As NumberSeriesYearLoadByNumberSeries

         Try
            ' NumberSeriesId here is the method's parameter, because Visual Basic names are
            ' case-insensitive.
            dr = New NumberSeriesYearLoadByNumberSeries(NumberSeriesYearLoadByNumberSeries_DR(NumberSeriesId))
            Do While dr.Read()
               Dim ObjectData As Model.NumberSeriesYear = New Model.NumberSeriesYear(DatabaseProvider)
               FillProperties(ObjectData, dr)
               objects.Add(ObjectData)
            Loop
         Finally
            If dr IsNot Nothing Then dr.Close()
         End Try
         Return objects
      End Function

      Private Function NumberSeriesYearLoadByNumberSeries_DR(ByVal numberSeriesId As Integer) As SqlDataReader
         Dim conn As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
         Dim cmd As SqlCommand = New Sqlcommand("NumberSeriesYear_LoadByNumberSeries", conn)
         cmd.CommandType = CommandType.StoredProcedure
         cmd.Parameters.Add("@NumberSeriesId", SqlDbType.Int).Value = NumberSeriesId
         conn.Open()
         ' Until ExecuteReader returns, no reader owns the connection, so a failure must close it
         ' here before rethrowing. Once the reader is returned, its Close releases the connection.
         Try
            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
         Catch
            conn.Close()
            Throw
         End Try
      End Function

      ''' <summary>
      ''' Copies the four columns onto the model. The second FillProperties overload exists only
      ''' because the other wrapper is a separate type.
      ''' </summary>
      Private Sub FillProperties(ByVal ObjectData As Model.NumberSeriesYear, ByVal dr As NumberSeriesYearLoadByNumberSeries)
         ObjectData.NumberSeriesYearId = dr.NumberSeriesYearId
         ObjectData.NumberSeriesId = dr.NumberSeriesId
         ObjectData.Year = dr.Year
         ObjectData.NextNumber = dr.NextNumber
      End Sub

      ''' <summary>
      ''' Returns Nothing when no row matches the series and year, because ObjectData is only set
      ''' inside the If. Only the first row is used.
      ''' </summary>
      Public Overrides Function LoadByNumberSeriesAndYear(ByVal numberSeriesId As Integer, ByVal year As Integer) As Model.NumberSeriesYear
         Dim ObjectData As Model.NumberSeriesYear
         Dim dr As NumberSeriesYearLoadByNumberSeriesAndYear

         Try
            ' Year and NumberSeriesId resolve to the lower-case parameters.
            dr = New NumberSeriesYearLoadByNumberSeriesAndYear(NumberSeriesYearLoadByNumberSeriesAndYear_DR(NumberSeriesId, Year))
            If dr.Read() Then
               ObjectData = New Model.NumberSeriesYear(DatabaseProvider)
               FillProperties(ObjectData, dr)
            End If
         Finally
            If dr IsNot Nothing Then dr.Close()
         End Try
         Return ObjectData
      End Function

      Private Function NumberSeriesYearLoadByNumberSeriesAndYear_DR(ByVal numberSeriesId As Integer, ByVal year As Integer) As SqlDataReader
         Dim conn As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
         Dim cmd As SqlCommand = New Sqlcommand("NumberSeriesYear_LoadByNumberSeriesAndYear", conn)
         cmd.CommandType = CommandType.StoredProcedure
         cmd.Parameters.Add("@NumberSeriesId", SqlDbType.Int).Value = NumberSeriesId
         cmd.Parameters.Add("@Year", SqlDbType.Int).Value = year
         conn.Open()
         Try
            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
         Catch
            conn.Close()
            Throw
         End Try
      End Function

      Private Sub FillProperties(ByVal ObjectData As Model.NumberSeriesYear, ByVal dr As NumberSeriesYearLoadByNumberSeriesAndYear)
         ObjectData.NumberSeriesYearId = dr.NumberSeriesYearId
         ObjectData.NumberSeriesId = dr.NumberSeriesId
         ObjectData.Year = dr.Year
         ObjectData.NextNumber = dr.NextNumber
      End Sub

      ''' <summary>
      ''' Passes the series id and year to NumberSeriesYear_IncrementNextNumber and reads nothing
      ''' back. A model object loaded earlier keeps its old NextNumber until it is loaded again.
      ''' </summary>
      Public Overrides Sub IncrementNextNumber(ByVal numberSeriesId As Integer, ByVal year As Integer)
         Dim conn As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
         Dim cmd As SqlCommand = New SqlCommand("NumberSeriesYear_IncrementNextNumber", conn)

         Try
            cmd.Parameters.Add("@NumberSeriesId", SqlDbType.Int).Value = numberSeriesId
            cmd.Parameters.Add("@Year", SqlDbType.Int).Value = year

            cmd.CommandType = CommandType.StoredProcedure
            conn.Open()
            cmd.ExecuteNonQuery()
         Finally
            ' Runs whether or not ExecuteNonQuery throws, so the connection is closed on both
            ' paths.
            conn.Close()
         End Try
      End Sub

#Region "Private Class NumberSeriesYearLoadByNumberSeries"
      ''' <summary>
      ''' Typed view over NumberSeriesYear_LoadByNumberSeries rows. The fields below store column
      ''' positions, which the properties use to read values.
      ''' </summary>
      Private Class NumberSeriesYearLoadByNumberSeries
         Inherits Provider.StoredProcedureWrapperBase

         Public Sub New(ByVal dataReader As SqlDataReader)
            MyBase.New(dataReader)
         End Sub


         Private _NumberSeriesYearId As Int32
         Private _NumberSeriesId As Int32
         Private _Year As Int32
         Private _NextNumber As Int32

         ''' <summary>
         ''' Resolves each column name to its position once. A renamed column in the procedure's
         ''' result must be renamed here too.
         ''' </summary>
         Protected Overrides Sub GetOrdinal()
            _NumberSeriesYearId = GartaNiaDB.SQLDataReader.GetOrdinal("NumberSeriesYearId")
            _NumberSeriesId = GartaNiaDB.SQLDataReader.GetOrdinal("NumberSeriesId")
            _Year = GartaNiaDB.SQLDataReader.GetOrdinal("Year")
            _NextNumber = GartaNiaDB.SQLDataReader.GetOrdinal("NextNumber")
         End Sub

#Region "Properties"
         Public ReadOnly Property NumberSeriesYearId() As Integer
            Get
               Return GartaNiaDB.GetInteger(_NumberSeriesYearId)
            End Get
         End Property

         Public ReadOnly Property NumberSeriesId() As Integer
            Get
               Return GartaNiaDB.GetInteger(_NumberSeriesId)
            End Get
         End Property

         Public ReadOnly Property Year() As Integer
            Get
               Return GartaNiaDB.GetInteger(_Year)
            End Get
         End Property

         Public ReadOnly Property NextNumber() As Integer
            Get
               Return GartaNiaDB.GetInteger(_NextNumber)
            End Get
         End Property

#End Region
      End Class
#End Region

#Region "Private Class NumberSeriesYearLoadByNumberSeriesAndYear"
      ''' <summary>
      ''' Same four columns as NumberSeriesYearLoadByNumberSeries, bound to the series-and-year
      ''' procedure. Column changes must be kept in step across both classes.
      ''' </summary>
      Private Class NumberSeriesYearLoadByNumberSeriesAndYear
         Inherits Provider.StoredProcedureWrapperBase

         Public Sub New(ByVal dataReader As SqlDataReader)
            MyBase.New(dataReader)
         End Sub


         Private _NumberSeriesYearId As Int32
         Private _NumberSeriesId As Int32
         Private _Year As Int32
         Private _NextNumber As Int32

         ''' <summary>
         ''' Stores the positions of the same four columns for the getters below.
         ''' </summary>
         Protected Overrides Sub GetOrdinal()
            _NumberSeriesYearId = GartaNiaDB.SQLDataReader.GetOrdinal("NumberSeriesYearId")
            _NumberSeriesId = GartaNiaDB.SQLDataReader.GetOrdinal("NumberSeriesId")
            _Year = GartaNiaDB.SQLDataReader.GetOrdinal("Year")
            _NextNumber = GartaNiaDB.SQLDataReader.GetOrdinal("NextNumber")
         End Sub

#Region "Properties"
         Public ReadOnly Property NumberSeriesYearId() As Integer
            Get
               Return GartaNiaDB.GetInteger(_NumberSeriesYearId)
            End Get
         End Property

         Public ReadOnly Property NumberSeriesId() As Integer
            Get
               Return GartaNiaDB.GetInteger(_NumberSeriesId)
            End Get
         End Property

         Public ReadOnly Property Year() As Integer
            Get
               Return GartaNiaDB.GetInteger(_Year)
            End Get
         End Property

         Public ReadOnly Property NextNumber() As Integer
            Get
               Return GartaNiaDB.GetInteger(_NextNumber)
            End Get
         End Property

#End Region
      End Class
#End Region

   End Class

End Namespace
