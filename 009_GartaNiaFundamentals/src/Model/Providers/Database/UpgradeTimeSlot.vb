' Stores and reads upgrade time slots through stored procedures over SqlClient, and each call
' opens its own connection from the provider's connection string. Save and Delete run a non-query
' and close the connection in a Finally. The three loaders share one shape: a private _DR helper
' opens a SqlDataReader with CloseConnection, a private wrapper class maps its columns by ordinal,
' and a FillProperties overload chosen by wrapper type copies each row into a new UpgradeTimeSlot.
' The reader's lifetime, and with it the connection's, ends when the loader closes the wrapper in
' its Finally.
Imports GartaNia.Fundamentals.Model.LicenseManager
Imports GartaNia.Fundamentals.Model.Providers
Imports Microsoft.Data.SqlClient
Namespace Model.Providers.Database
  Public Class UpgradeTimeSlot
    Inherits Providers.UpgradeTimeSlot

#Region "Properties"

    ''' <summary>
    ''' The constructor only accepts a Database.Provider. This cast turns the base class's Provider
    ''' back into that type so ConnectionString can be reached, and CType throws
    ''' InvalidCastException if the base holds any other provider type.
    ''' </summary>
    Private ReadOnly Property DatabaseProvider() As Database.Provider
      Get
        Return CType(Me.Provider, Database.Provider)
      End Get
    End Property

    Private Property UpgradeTimeSlotLoadAvailableTimeSlotsDR As UpgradeTimeSlotLoadAll

#End Region

#Region "Public Methods"

    Public Sub New(ByVal provider As Database.Provider)
      MyBase.New(provider)
    End Sub

#End Region

#Region "Database Methods"

    ''' <summary>
    ''' Sends every field of the slot to UpgradeTimeSlot_Save and returns the integer the procedure
    ''' RETURNs. What that number means is up to the procedure; one that ends without an explicit
    ''' RETURN gives 0.
    ''' </summary>
    Public Overloads Overrides Function Save(ByVal upgradeTimeSlot As GartaNia.Fundamentals.Model.LicenseManager.UpgradeTimeSlot) As Integer
      Dim objConnection As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim objCommand As New SqlCommand("UpgradeTimeSlot_Save", objConnection)
      Try
        With upgradeTimeSlot
          objCommand.Parameters.Add("@UpgradeTimeSlotId", SqlDbType.Int).Value = .UpgradeTimeSlotId
          objCommand.Parameters.Add("@Application", SqlDbType.Int).Value = .Application
          objCommand.Parameters.Add("@UpgradeDate", SqlDbType.DateTime).Value = .UpgradeDate
          objCommand.Parameters.Add("@UpgradeTimeFrom", SqlDbType.Int).Value = .UpgradeTimeFrom
          objCommand.Parameters.Add("@UpgradeTimeTo", SqlDbType.Int).Value = .UpgradeTimeTo
          objCommand.Parameters.Add("@Technician", SqlDbType.NVarChar, 50).Value = .Technician
          objCommand.Parameters.Add("@OutsideWorkingHours", SqlDbType.Float).Value = .OutsideWorkingHours
          objCommand.Parameters.Add("@AppointmentId", SqlDbType.NVarChar, 500).Value = .AppointmentId
          objCommand.Parameters.Add("@IsDemoSlot", SqlDbType.NVarChar, 500).Value = .IsDemoSlot
        End With

        ' A ReturnValue parameter picks up the procedure's RETURN status rather than a result set
        ' or output column, so its name only matters for the lookup after execution.
        objCommand.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
        objCommand.CommandType = CommandType.StoredProcedure
        ' Open sits inside the Try, so the Finally's Close runs even when opening or executing
        ' fails.
        objConnection.Open()
        objCommand.ExecuteNonQuery()

        ' The value is read after ExecuteNonQuery because return values are only filled once the
        ' command has finished.
        Save = CType(objCommand.Parameters.Item("@ReturnId").Value, Integer)
      Finally
        objConnection.Close()
      End Try
    End Function

    ''' <summary>
    ''' Builds one UpgradeTimeSlot per row of UpgradeTimeSlot_LoadAll, in the order the procedure
    ''' returns them. An empty result gives an empty list, not Nothing.
    ''' </summary>
    Public Overloads Overrides Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.LicenseManager.UpgradeTimeSlot)
      Dim mCol As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.LicenseManager.UpgradeTimeSlot)

      Dim dr As UpgradeTimeSlotLoadAll = Nothing
      Try
        ' If the helper throws, dr stays Nothing, and the helper has already closed its own
        ' connection, so the Finally has nothing to release.
        dr = New UpgradeTimeSlotLoadAll(UpgradeTimeSlotLoadAll_DR)
        Do Until dr.Read = False
          ' Each object gets the same provider, so objects loaded here can later reach the
          ' database through it.
          Dim Obj As New GartaNia.Fundamentals.Model.LicenseManager.UpgradeTimeSlot(DatabaseProvider)
          FillProperties(Obj, dr)
          mCol.Add(Obj)
        Loop
      Finally
        ' Closing the wrapper is the only release of the reader here; because the reader was
        ' opened with CloseConnection, the connection has no other owner.
        If dr IsNot Nothing Then
          dr.Close()
        End If
      End Try

      Return mCol
    End Function

    ''' <summary>
    ''' One of three overloads, picked at compile time by the wrapper type passed in; this one
    ''' serves LoadAll.
    ''' </summary>
    Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.LicenseManager.UpgradeTimeSlot, ByVal dr As UpgradeTimeSlotLoadAll)
      With ObjectData
        .UpgradeTimeSlotId = dr.UpgradeTimeSlotId
        .Application = dr.Application
        .UpgradeDate = dr.UpgradeDate
        .UpgradeTimeFrom = dr.UpgradeTimeFrom
        .UpgradeTimeTo = dr.UpgradeTimeTo
        .Technician = dr.Technician
        .OutsideWorkingHours = dr.OutsideWorkingHours
        ' The column comes through as an integer and any non-zero value counts as locked, so 1 or
        ' -1 give True and only 0 gives False.
        .Locked = (dr.Locked <> 0)
        .AppointmentId = dr.AppointmentId
        .IsDemoSlot = dr.IsDemoSlot
      End With
    End Sub

    ''' <summary>
    ''' Returns an open reader whose connection closes together with it, so the caller must close
    ''' the reader; the connection itself is never handed out.
    ''' </summary>
    Private Function UpgradeTimeSlotLoadAll_DR() As SqlDataReader
      Dim objConnection As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim objCommand As New SqlCommand("UpgradeTimeSlot_LoadAll", objConnection)
      objCommand.CommandType = CommandType.StoredProcedure
      ' Open runs before the Try, so a failed Open throws straight out with nothing to clean up.
      objConnection.Open()
      Dim dr As SqlDataReader = Nothing
      Try
        dr = objCommand.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        objConnection.Close()
        Throw
      End Try

      Return dr
    End Function

    ''' <summary>
    ''' Same loop as LoadAll, but rows come from UpgradeTimeSlot_LoadAvailableTimeSlots.
    ''' daysSinceNow is passed through unchanged, and how it filters rows is decided inside the
    ''' procedure.
    ''' </summary>
    Public Overloads Overrides Function LoadAvailableTimeSlots(ByVal daysSinceNow As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.LicenseManager.UpgradeTimeSlot)
      Dim mCol As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.LicenseManager.UpgradeTimeSlot)

      Dim dr As UpgradeTimeSlotLoadAvailableTimeSlots = Nothing
      Try
        dr = New UpgradeTimeSlotLoadAvailableTimeSlots(UpgradeTimeSlotLoadAvailableTimeSlots_DR(daysSinceNow))
        Do Until dr.Read = False
          Dim Obj As New GartaNia.Fundamentals.Model.LicenseManager.UpgradeTimeSlot(DatabaseProvider)
          FillProperties(Obj, dr)
          mCol.Add(Obj)
        Loop
      Finally
        If dr IsNot Nothing Then
          dr.Close()
        End If
      End Try

      Return mCol
    End Function

    ''' <summary>
    ''' Identical mapping to the LoadAll overload; it exists because the wrapper types are separate
    ''' classes with no shared row interface.
    ''' </summary>
    Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.LicenseManager.UpgradeTimeSlot, ByVal dr As UpgradeTimeSlotLoadAvailableTimeSlots)
      With ObjectData
        .UpgradeTimeSlotId = dr.UpgradeTimeSlotId
        .Application = dr.Application
        .UpgradeDate = dr.UpgradeDate
        .UpgradeTimeFrom = dr.UpgradeTimeFrom
        .UpgradeTimeTo = dr.UpgradeTimeTo
        .Technician = dr.Technician
        .OutsideWorkingHours = dr.OutsideWorkingHours
        .Locked = (dr.Locked <> 0)
        .AppointmentId = dr.AppointmentId
        .IsDemoSlot = dr.IsDemoSlot
      End With
    End Sub

    Private Function UpgradeTimeSlotLoadAvailableTimeSlots_DR(ByVal daysSinceNow As Integer) As SqlDataReader
      Dim objConnection As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim objCommand As New SqlCommand("UpgradeTimeSlot_LoadAvailableTimeSlots", objConnection)
      ' The day count is the procedure's only input.
      objCommand.Parameters.Add("@DaysSinceNow", SqlDbType.Int).Value = daysSinceNow
      objCommand.CommandType = CommandType.StoredProcedure
      objConnection.Open()
      Dim dr As SqlDataReader = Nothing
      Try
        dr = objCommand.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        objConnection.Close()
        Throw
      End Try

      Return dr
    End Function

    ''' <summary>
    ''' Removes one slot by id. The procedure's return status is not read, so a missing id raises
    ''' nothing here unless the procedure itself raises an error.
    ''' </summary>
    Public Overloads Overrides Sub Delete(ByVal upgradeTimeSlotId As Integer)
      Dim objConnection As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim objCommand As New SqlCommand("UpgradeTimeSlot_Delete", objConnection)
      objCommand.Parameters.Add("@UpgradeTimeSlotId", SqlDbType.Int).Value = upgradeTimeSlotId
      objCommand.CommandType = CommandType.StoredProcedure
      Try
        objConnection.Open()
        objCommand.ExecuteNonQuery()
      Finally
        objConnection.Close()
      End Try
    End Sub

    ''' <summary>
    ''' The obsolete-appointments wrapper has no Locked column, so this overload leaves Locked as
    ''' the new object already had it.
    ''' </summary>
    Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.LicenseManager.UpgradeTimeSlot, ByVal dr As UpgradeTimeSlotLoadObsoleteAppoinments)
      With ObjectData
        .UpgradeTimeSlotId = dr.UpgradeTimeSlotId
        .Application = dr.Application
        .UpgradeDate = dr.UpgradeDate
        .UpgradeTimeFrom = dr.UpgradeTimeFrom
        .UpgradeTimeTo = dr.UpgradeTimeTo
        .Technician = dr.Technician
        .OutsideWorkingHours = dr.OutsideWorkingHours
        .AppointmentId = dr.AppointmentId
        .IsDemoSlot = dr.IsDemoSlot
      End With
    End Sub

    Public Overloads Overrides Function LoadObsoleteAppoinments(ByVal daysOffset As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.LicenseManager.UpgradeTimeSlot)
      Dim mCol As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.LicenseManager.UpgradeTimeSlot)

      Dim dr As UpgradeTimeSlotLoadObsoleteAppoinments = Nothing
      Try
        dr = New UpgradeTimeSlotLoadObsoleteAppoinments(UpgradeTimeSlotLoadObsoleteAppoinments_DR(daysOffset))
        Do Until dr.Read = False
          Dim Obj As New GartaNia.Fundamentals.Model.LicenseManager.UpgradeTimeSlot(DatabaseProvider)
          FillProperties(Obj, dr)
          mCol.Add(Obj)
        Loop
      Finally
        If dr IsNot Nothing Then
          dr.Close()
        End If
      End Try

      Return mCol
    End Function

    Private Function UpgradeTimeSlotLoadObsoleteAppoinments_DR(ByVal daysOffset As Integer) As SqlDataReader
      Dim objConnection As New SqlConnection(DatabaseProvider.ConnectionString)
      ' The procedure name here is UpgradeTimeSlot_LoadObsolete, which differs from the method and
      ' wrapper names.
      Dim objCommand As New SqlCommand("UpgradeTimeSlot_LoadObsolete", objConnection)
      objCommand.Parameters.Add("@DaysOffset", SqlDbType.Int).Value = daysOffset
      objCommand.CommandType = CommandType.StoredProcedure
      objConnection.Open()
      Dim dr As SqlDataReader = Nothing
      Try
        dr = objCommand.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        objConnection.Close()
        Throw
      End Try

      Return dr
    End Function

#End Region

#Region "Store Procedure Wrapper Classes"


    ''' <summary>
    ''' Typed view over the LoadAll reader: GetOrdinal caches each column's position, and each
    ''' property reads the current row by that position.
    ''' </summary>
    Private Class UpgradeTimeSlotLoadAll
      Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' Every field holds a column ordinal, not a column value, which is why even the date and
      ''' string columns have Integer fields.
      ''' </summary>
      Private _UpgradeTimeSlotId As Integer
      Private _Application As Integer
      Private _UpgradeDate As Integer
      Private _UpgradeTimeFrom As Integer
      Private _UpgradeTimeTo As Integer
      Private _Technician As Integer
      Private _OutsideWorkingHours As Integer
      Private _Locked As Integer
      Private _AppointmentId As Integer
      Private _IsDemoSlot As Integer

      Public Sub New(ByVal dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' SqlDataReader.GetOrdinal throws IndexOutOfRangeException for a name it cannot find, so the
      ''' result set must carry all ten of these columns.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _UpgradeTimeSlotId = SQLDataReader.GetOrdinal("UpgradeTimeSlotId")
        _Application = SQLDataReader.GetOrdinal("Application")
        _UpgradeDate = SQLDataReader.GetOrdinal("UpgradeDate")
        _UpgradeTimeFrom = SQLDataReader.GetOrdinal("UpgradeTimeFrom")
        _UpgradeTimeTo = SQLDataReader.GetOrdinal("UpgradeTimeTo")
        _Technician = SQLDataReader.GetOrdinal("Technician")
        _OutsideWorkingHours = SQLDataReader.GetOrdinal("OutsideWorkingHours")
        _Locked = SQLDataReader.GetOrdinal("Locked")
        _AppointmentId = SQLDataReader.GetOrdinal("AppointmentId")
        _IsDemoSlot = SQLDataReader.GetOrdinal("IsDemoSlot")
      End Sub

      Public ReadOnly Property UpgradeTimeSlotId() As Integer
        Get
          Return GetInteger(_UpgradeTimeSlotId)
        End Get
      End Property

      Public ReadOnly Property Application() As Integer
        Get
          Return GetInteger(_Application)
        End Get
      End Property

      Public ReadOnly Property UpgradeDate() As Date
        Get
          Return GetDateTime(_UpgradeDate)
        End Get
      End Property

      Public ReadOnly Property UpgradeTimeFrom() As Integer
        Get
          Return GetInteger(_UpgradeTimeFrom)
        End Get
      End Property

      Public ReadOnly Property UpgradeTimeTo() As Integer
        Get
          Return GetInteger(_UpgradeTimeTo)
        End Get
      End Property

      Public ReadOnly Property Technician() As String
        Get
          Return GetString(_Technician)
        End Get
      End Property

      Public ReadOnly Property OutsideWorkingHours() As Double
        Get
          Return GetDouble(_OutsideWorkingHours)
        End Get
      End Property

      ''' <summary>
      ''' Kept as an integer here; FillProperties turns it into a Boolean by comparing with 0.
      ''' </summary>
      Public ReadOnly Property Locked() As Integer
        Get
          Return GetInteger(_Locked)
        End Get
      End Property

      Public ReadOnly Property AppointmentId() As String
        Get
          Return GetString(_AppointmentId)
        End Get
      End Property

      ''' <summary>
      ''' Read as a bit column, unlike Locked, which is read as an integer.
      ''' </summary>
      Public ReadOnly Property IsDemoSlot() As Boolean
        Get
          Return GetBoolean(_IsDemoSlot)
        End Get
      End Property

    End Class

    ''' <summary>
    ''' Same ten columns and getters as the LoadAll wrapper, read from the available-slots result
    ''' set.
    ''' </summary>
    Private Class UpgradeTimeSlotLoadAvailableTimeSlots
      Inherits Provider.StoredProcedureWrapperBase

      Private _UpgradeTimeSlotId As Integer
      Private _Application As Integer
      Private _UpgradeDate As Integer
      Private _UpgradeTimeFrom As Integer
      Private _UpgradeTimeTo As Integer
      Private _Technician As Integer
      Private _OutsideWorkingHours As Integer
      Private _Locked As Integer
      Private _AppointmentId As Integer
      Private _IsDemoSlot As Integer

      Public Sub New(ByVal dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      Protected Overrides Sub GetOrdinal()
        _UpgradeTimeSlotId = SQLDataReader.GetOrdinal("UpgradeTimeSlotId")
        _Application = SQLDataReader.GetOrdinal("Application")
        _UpgradeDate = SQLDataReader.GetOrdinal("UpgradeDate")
        _UpgradeTimeFrom = SQLDataReader.GetOrdinal("UpgradeTimeFrom")
        _UpgradeTimeTo = SQLDataReader.GetOrdinal("UpgradeTimeTo")
        _Technician = SQLDataReader.GetOrdinal("Technician")
        _OutsideWorkingHours = SQLDataReader.GetOrdinal("OutsideWorkingHours")
        _Locked = SQLDataReader.GetOrdinal("Locked")
        _AppointmentId = SQLDataReader.GetOrdinal("AppointmentId")
        _IsDemoSlot = SQLDataReader.GetOrdinal("IsDemoSlot")
      End Sub

      Public ReadOnly Property UpgradeTimeSlotId() As Integer
        Get
          Return GetInteger(_UpgradeTimeSlotId)
        End Get
      End Property

      Public ReadOnly Property Application() As Integer
        Get
          Return GetInteger(_Application)
        End Get
      End Property

      Public ReadOnly Property UpgradeDate() As Date
        Get
          Return GetDateTime(_UpgradeDate)
        End Get
      End Property

      Public ReadOnly Property UpgradeTimeFrom() As Integer
        Get
          Return GetInteger(_UpgradeTimeFrom)
        End Get
      End Property

      Public ReadOnly Property UpgradeTimeTo() As Integer
        Get
          Return GetInteger(_UpgradeTimeTo)
        End Get
      End Property

      Public ReadOnly Property Technician() As String
        Get
          Return GetString(_Technician)
        End Get
      End Property

      Public ReadOnly Property OutsideWorkingHours() As Double
        Get
          Return GetDouble(_OutsideWorkingHours)
        End Get
      End Property

      Public ReadOnly Property Locked() As Integer
        Get
          Return GetInteger(_Locked)
        End Get
      End Property

      Public ReadOnly Property AppointmentId() As String
        Get
          Return GetString(_AppointmentId)
        End Get
      End Property

      Public ReadOnly Property IsDemoSlot() As Boolean
        Get
          Return GetBoolean(_IsDemoSlot)
        End Get
      End Property

    End Class

    ''' <summary>
    ''' Nine columns, with no Locked, so the UpgradeTimeSlot_LoadObsolete result set may omit it.
    ''' </summary>
    Private Class UpgradeTimeSlotLoadObsoleteAppoinments
      Inherits Provider.StoredProcedureWrapperBase

      Private _UpgradeTimeSlotId As Integer
      Private _Application As Integer
      Private _UpgradeDate As Integer
      Private _UpgradeTimeFrom As Integer
      Private _UpgradeTimeTo As Integer
      Private _Technician As Integer
      Private _OutsideWorkingHours As Integer
      Private _AppointmentId As Integer
      Private _IsDemoSlot As Integer

      Public Sub New(ByVal dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' The same lookups as the other wrappers minus Locked; a missing column still makes
      ''' GetOrdinal throw.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _UpgradeTimeSlotId = SQLDataReader.GetOrdinal("UpgradeTimeSlotId")
        _Application = SQLDataReader.GetOrdinal("Application")
        _UpgradeDate = SQLDataReader.GetOrdinal("UpgradeDate")
        _UpgradeTimeFrom = SQLDataReader.GetOrdinal("UpgradeTimeFrom")
        _UpgradeTimeTo = SQLDataReader.GetOrdinal("UpgradeTimeTo")
        _Technician = SQLDataReader.GetOrdinal("Technician")
        _OutsideWorkingHours = SQLDataReader.GetOrdinal("OutsideWorkingHours")
        _AppointmentId = SQLDataReader.GetOrdinal("AppointmentId")
        _IsDemoSlot = SQLDataReader.GetOrdinal("IsDemoSlot")
      End Sub

      Public ReadOnly Property UpgradeTimeSlotId() As Integer
        Get
          Return GetInteger(_UpgradeTimeSlotId)
        End Get
      End Property

      Public ReadOnly Property Application() As Integer
        Get
          Return GetInteger(_Application)
        End Get
      End Property

      Public ReadOnly Property UpgradeDate() As Date
        Get
          Return GetDateTime(_UpgradeDate)
        End Get
      End Property

      Public ReadOnly Property UpgradeTimeFrom() As Integer
        Get
          Return GetInteger(_UpgradeTimeFrom)
        End Get
      End Property

      Public ReadOnly Property UpgradeTimeTo() As Integer
        Get
          Return GetInteger(_UpgradeTimeTo)
        End Get
      End Property

      Public ReadOnly Property Technician() As String
        Get
          Return GetString(_Technician)
        End Get
      End Property

      Public ReadOnly Property OutsideWorkingHours() As Double
        Get
          Return GetDouble(_OutsideWorkingHours)
        End Get
      End Property

      Public ReadOnly Property AppointmentId() As String
        Get
          Return GetString(_AppointmentId)
        End Get
      End Property

      Public ReadOnly Property IsDemoSlot() As Boolean
        Get
          Return GetBoolean(_IsDemoSlot)
        End Get
      End Property

    End Class

#End Region

  End Class
End Namespace
