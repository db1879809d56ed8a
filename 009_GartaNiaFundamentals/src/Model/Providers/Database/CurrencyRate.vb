' Reads and writes currency rates for the database provider, calling one stored procedure per
' operation. Each load has a _DR helper that opens a connection and returns a SqlDataReader opened
' with CloseConnection. The public method wraps that reader in CurrencyRateLoadById, whose stored
' column positions feed FillProperties, which copies one row into a Model.Currency.CurrencyRate.
' All four loads share that wrapper, so every procedure they call must return the same seven
' columns. Disable, Delete and Save each open their own connection, run a non-query and close the
' connection in Finally.
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Model

Namespace Model.Providers.Database
  Public Class CurrencyRate
    Inherits Model.Providers.CurrencyRate

#Region "Constructors"
    Public Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub
#End Region


    ''' <summary>
    ''' Gives the database view of the provider passed to the constructor, which supplies the
    ''' connection string for every command in this class.
    ''' </summary>
    Private ReadOnly Property DatabaseProvider As Provider
      Get
        Return CType(Provider, Provider)
      End Get
    End Property


#Region "LoadById"
    ''' <summary>
    ''' Typed view over the reader returned by any of the four load procedures. GetOrdinal stores
    ''' each column's position by name, and each property reads the current row at that position.
    ''' LoadByDate, LoadByCurrencyIdAndDate and LoadByCurrencyId reuse it, so if any of those
    ''' procedures renames or drops a column, GetOrdinal throws for that load.
    ''' </summary>
    Private class CurrencyRateLoadById
      Inherits Provider.StoredProcedureWrapperBase

      Public sub New(byval dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      protected overrides sub GetOrdinal()
        _CurrencyRateId = GartaNiaDB.SQLDataReader.GetOrdinal("CurrencyRateId")
        _CurrencyId = GartaNiaDB.SQLDataReader.GetOrdinal("CurrencyId")
        _Rate = GartaNiaDB.SQLDataReader.GetOrdinal("Rate")
        _EffectiveDate = GartaNiaDB.SQLDataReader.GetOrdinal("EffectiveDate")
        _Disabled = GartaNiaDB.SQLDataReader.GetOrdinal("Disabled")
        _SynchronizeSource = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeSource")
        _SynchronizeIdentifier = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeIdentifier")
      End Sub

      ''' <summary>
      ''' Each Integer field here holds a column position, not a value; the matching property turns
      ''' it into the row's value of its own type, such as the Decimal for Rate or the String for
      ''' SynchronizeIdentifier.
      ''' </summary>
      Private _CurrencyRateId As Integer
      Public ReadOnly Property CurrencyRateId As Integer
        Get
          Return GartaNiaDB.GetInteger(_CurrencyRateId)
        End Get
      End Property

      Private _CurrencyId As Integer
      Public ReadOnly Property CurrencyId As Integer
        Get
          Return GartaNiaDB.GetInteger(_CurrencyId)
        End Get
      End Property

      Private _Rate As Integer
      Public ReadOnly Property Rate As Decimal
        Get
          Return GartaNiaDB.GetDecimal(_Rate)
        End Get
      End Property

      Private _EffectiveDate As Integer
      Public ReadOnly Property EffectiveDate As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_EffectiveDate)
        End Get
      End Property

      Private _Disabled As Integer
      Public ReadOnly Property Disabled As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_Disabled)
        End Get
      End Property

      Private _SynchronizeSource As Integer
      Public ReadOnly Property SynchronizeSource As Integer
        Get
          Return GartaNiaDB.GetInteger(_SynchronizeSource)
        End Get
      End Property

      Private _SynchronizeIdentifier As Integer
      Public ReadOnly Property SynchronizeIdentifier As String
        Get
          Return GartaNiaDB.GetString(_SynchronizeIdentifier)
        End Get
      End Property
    End Class

    ''' <summary>
    ''' Copies every column of the current row into the model object. Call it only after a
    ''' successful Read, because the getters read whichever row the reader is positioned on.
    ''' </summary>
    Private Sub FillProperties(ByVal objectData As Model.Currency.CurrencyRate, ByVal dr As CurrencyRateLoadById)
      objectData.CurrencyRateId = dr.CurrencyRateId
      objectData.CurrencyId = dr.CurrencyId
      objectData.Rate = dr.Rate
      objectData.EffectiveDate = dr.EffectiveDate
      objectData.Disabled = dr.Disabled
      objectData.SynchronizeSource = dr.SynchronizeSource
      objectData.SynchronizeIdentifier = dr.SynchronizeIdentifier

    End Sub

    ''' <summary>
    ''' Opens the connection and hands back the open reader. With CommandBehavior.CloseConnection,
    ''' the connection closes when the reader does, so the caller owns both from here on.
    ''' </summary>
    Private Function CurrencyRateLoadById_DR(ByVal currencyRateId As Integer) As SqlDataReader
      Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim command As New SqlCommand("CurrencyRate_LoadById", connection)
      command.Parameters.Add("@CurrencyRateId", SqlDbType.Int).Value = currencyRateId
      command.CommandType = CommandType.StoredProcedure

      connection.Open()
      Try
        Return command.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        connection.Close()
        Throw
      End Try
    End Function

    ''' <summary>
    ''' Returns Nothing when the procedure yields no row; if several rows come back, only the first
    ''' is read.
    ''' </summary>
    Public Overrides Function LoadById(currencyRateId As Integer) As Model.Currency.CurrencyRate
      Dim objectData As Model.Currency.CurrencyRate = Nothing
      Dim dr As CurrencyRateLoadById = Nothing
      Try
        dr = New CurrencyRateLoadById(CurrencyRateLoadById_DR(currencyRateId))
        If dr.Read = True Then
          objectData = New Model.Currency.CurrencyRate(DatabaseProvider)

          FillProperties(objectData, dr)

        End If
      Finally
        ' dr stays Nothing if the _DR call throws, and the connection was already closed there.
        ' Otherwise closing dr here releases the connection even when filling the object fails.
        If dr IsNot Nothing Then
          dr.Close()
        End If
      End Try

      Return objectData
    End Function
#End Region

#Region "LoadByDate"
    Private Function CurrencyRateLoadByDate_DR(ByVal effectiveDate As DateTime) As SqlDataReader
      Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim command As New SqlCommand("CurrencyRate_LoadByDate", connection)
      ' SqlDbType.Date carries only the date part, so any time of day in effectiveDate is dropped
      ' before it reaches the procedure.
      command.Parameters.Add("@Date", SqlDbType.Date).Value = effectiveDate
      command.CommandType = CommandType.StoredProcedure

      connection.Open()
      Try
        Return command.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        connection.Close()
        Throw
      End Try
    End Function

    Public Overrides Function LoadByDate(effectiveDate As DateTime) As GartaNiaObjectList(Of Model.Currency.CurrencyRate)
      Dim collection As New GartaNiaObjectList(Of Model.Currency.CurrencyRate)
      Dim objectData As Model.Currency.CurrencyRate
      Dim dr As CurrencyRateLoadById = Nothing

      ' Computes the last millisecond of the current local day, converts it to UTC and stamps it
      ' on every rate returned. For example, at UTC+2 the local 23:59:59.999 becomes 21:59:59.999
      ' UTC. The value depends on today's date, not on effectiveDate, and is computed once before
      ' the loop.
      Dim expireTimeUTC As DateTime = DateTime.Today
      expireTimeUTC = expireTimeUTC.AddHours(23)
      expireTimeUTC = expireTimeUTC.AddMinutes(59)
      expireTimeUTC = expireTimeUTC.AddSeconds(59)
      expireTimeUTC = expireTimeUTC.AddMilliseconds(999)
      expireTimeUTC = expireTimeUTC.ToUniversalTime

      Try
        dr = New CurrencyRateLoadById(CurrencyRateLoadByDate_DR(effectiveDate))
        While dr.Read = True
          objectData = Model.Currency.CurrencyRate.Create(DatabaseProvider)

          FillProperties(objectData, dr)

          ' Only LoadByDate sets ExpireTimeUTC; the other loads leave it at the object's default.
          objectData.ExpireTimeUTC = expireTimeUTC

          collection.Add(objectData)
        End While
      Finally
        If dr IsNot Nothing Then
          dr.Close()
        End If
      End Try

      Return collection
    End Function
#End Region

#Region "LoadByCurrencyIdAndDate"
    Private Function CurrencyRateLoadByCurrencyIdAndDate_DR(ByVal currencyId As Integer, ByVal effectiveDate As DateTime) As SqlDataReader
      Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim command As New SqlCommand("CurrencyRate_LoadByCurrencyIdAndDate", connection)
      ' Stored procedure parameters are bound by name, so the order in which @Date and @CurrencyId
      ' are added does not matter.
      command.Parameters.Add("@Date", SqlDbType.Date).Value = effectiveDate
      command.Parameters.Add("@CurrencyId", SqlDbType.Int).Value = currencyId
      command.CommandType = CommandType.StoredProcedure

      connection.Open()
      Try
        Return command.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        connection.Close()
        Throw
      End Try
    End Function

    ''' <summary>
    ''' Follows the same single-row rule as LoadById: it returns Nothing when no rate matches and
    ''' the first row otherwise.
    ''' </summary>
    Public Overrides Function LoadByCurrencyIdAndDate(currencyId As Integer, effectiveDate As DateTime) As Model.Currency.CurrencyRate
      Dim objectData As Model.Currency.CurrencyRate = Nothing
      Dim dr As CurrencyRateLoadById = Nothing
      Try
        dr = New CurrencyRateLoadById(CurrencyRateLoadByCurrencyIdAndDate_DR(currencyId, effectiveDate))
        If dr.Read = True Then
          objectData = New Model.Currency.CurrencyRate(DatabaseProvider)

          FillProperties(objectData, dr)

        End If
      Finally
        If dr IsNot Nothing Then
          dr.Close()
        End If
      End Try

      Return objectData
    End Function
#End Region

#Region "LoadByCurrencyId"
    Private Function CurrencyRateLoadByCurrencyId_DR(ByVal currencyId As Integer, ByVal recordCount As Integer) As SqlDataReader
      Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim command As New SqlCommand("CurrencyRate_LoadByCurrencyId", connection)
      command.Parameters.Add("@CurrencyId", SqlDbType.Int).Value = currencyId
      ' recordCount goes to the procedure unchanged, and any limit on the rows is applied there.
      ' The list keeps the order in which the rows arrive.
      command.Parameters.Add("@RecordCount", SqlDbType.Int).Value = recordCount
      command.CommandType = CommandType.StoredProcedure

      connection.Open()
      Try
        Return command.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        connection.Close()
        Throw
      End Try
    End Function

    Public Overrides Function LoadByCurrencyId(currencyId As Integer, recordCount As Integer) As GartaNiaObjectList(Of Model.Currency.CurrencyRate)
      Dim collection As New GartaNiaObjectList(Of Model.Currency.CurrencyRate)
      Dim dr As CurrencyRateLoadById = Nothing
      Try
        dr = New CurrencyRateLoadById(CurrencyRateLoadByCurrencyId_DR(currencyId, recordCount))
        Do While dr.Read = True
          Dim objectData As Model.Currency.CurrencyRate = New Model.Currency.CurrencyRate(DatabaseProvider)

          FillProperties(objectData, dr)

          collection.Add(objectData)
        Loop
      Finally
        If dr IsNot Nothing Then
          dr.Close()
        End If
      End Try

      Return collection
    End Function
#End Region

#Region "Disable"
    ''' <summary>
    ''' The connection is closed in Finally whether Open or the command fails; closing a connection
    ''' that never opened does nothing.
    ''' </summary>
    Public Overrides Sub Disable(currencyRateId As Integer)
      Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim command As New SqlCommand("CurrencyRate_Disable", connection)
      Try
        command.Parameters.Add("@CurrencyRateId", SqlDbType.Int).Value = currencyRateId

        command.CommandType = CommandType.StoredProcedure

        connection.Open()

        command.ExecuteNonQuery()
      Finally
        connection.Close()
      End Try
    End Sub
#End Region

#Region "Delete"
    ''' <summary>
    ''' Has the same shape as Disable. The affected-row count from ExecuteNonQuery is discarded, so
    ''' a missing id is not signalled by this method.
    ''' </summary>
    Public Overrides Sub Delete(currencyRateId As Integer)
      Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim command As New SqlCommand("CurrencyRate_Delete", connection)
      Try
        command.Parameters.Add("@CurrencyRateId", SqlDbType.Int).Value = currencyRateId

        command.CommandType = CommandType.StoredProcedure

        connection.Open()

        command.ExecuteNonQuery()
      Finally
        connection.Close()
      End Try
    End Sub
#End Region

#Region "Save"
    ''' <summary>
    ''' Sends every field, including the current CurrencyRateId, and returns the procedure's RETURN
    ''' value. The id is not written back into currencyRate, so a caller that needs it must take it
    ''' from the result.
    ''' </summary>
    Public Overrides Function Save(currencyRate As Model.Currency.CurrencyRate) As Integer
      Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim command As New SqlCommand("CurrencyRate_Save", connection)
      Try
        command.Parameters.Add("@CurrencyRateId", SqlDbType.Int).Value = currencyRate.CurrencyRateId
        command.Parameters.Add("@CurrencyId", SqlDbType.Int).Value = currencyRate.CurrencyId
        command.Parameters.Add("@Rate", SqlDbType.Decimal).Value = currencyRate.Rate
        command.Parameters.Add("@EffectiveDate", SqlDbType.Date).Value = currencyRate.EffectiveDate
        command.Parameters.Add("@Disabled", SqlDbType.Bit).Value = currencyRate.Disabled
        command.Parameters.Add("@SynchronizeSource", SqlDbType.Int).Value = currencyRate.SynchronizeSource
        command.Parameters.Add("@SynchronizeIdentifier", SqlDbType.NVarChar).Value = currencyRate.SynchronizeIdentifier

        ' The ReturnValue parameter receives the integer from the procedure's RETURN statement;
        ' without it, the lookup of @ReturnId at the end would fail.
        command.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

        command.CommandType = CommandType.StoredProcedure

        connection.Open()

        command.ExecuteNonQuery()
      Finally
        connection.Close()
      End Try

      ' Read after the connection is closed; the parameter already holds the value once
      ' ExecuteNonQuery has completed.
      Return CType(command.Parameters("@ReturnId").Value, Integer)
    End Function
#End Region
  End Class
End Namespace
