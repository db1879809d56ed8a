' Reads, writes and deletes ads message records through SQL Server stored procedures for the
' license manager's ads message model. Each load operation pairs a private reader-wrapper class
' with a _DR function. The wrapper maps result columns to typed properties. The _DR function opens
' a connection and returns a reader that owns it. The public method reads the rows, copies them
' into new model objects and closes the reader in a Finally block. Save and Delete open their own
' connection per call and close it in Finally, and every call takes its connection string from the
' provider passed to the constructor.
Imports System.Data
Imports GartaNia.Fundamentals.Model.LicenseManager
Imports Microsoft.Data.SqlClient

Namespace Model.Providers.Database

  Public Class AdsMessage
    Inherits Providers.AdsMessage

#Region "Constructor"

    Public Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

#End Region

    ''' <summary>
    ''' Narrows the base Provider reference to the database provider type so that its
    ''' ConnectionString can be reached; the DirectCast throws InvalidCastException if the
    ''' constructor was given a provider of another runtime type.
    ''' </summary>
    Private ReadOnly Property DatabaseProvider As Provider
      Get
        Return DirectCast(Provider, Provider)
      End Get
    End Property

#Region "LoadAll"

#Region "DR"

    ''' <summary>
    ''' Wraps the reader returned by AdsMessageLoadAll_DR and exposes one typed property per column
    ''' of the AdsMessage_LoadAll result set; the private integer fields hold column ordinals, not
    ''' values.
    ''' </summary>
    Private Class AdsMessageLoadAll
      Inherits Provider.StoredProcedureWrapperBase

      Public Sub New(ByVal dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      Private _MessageId As Integer
      Private _Version As Integer
      Private _MessageText As Integer
      Private _Enabled As Integer
      Private _CountryId As Integer

      ''' <summary>
      ''' Resolves each column's position by name. SqlDataReader.GetOrdinal throws
      ''' IndexOutOfRangeException if the procedure's result set lacks a column, so renaming a
      ''' column in the procedure needs a matching change here.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _MessageId = SQLDataReader.GetOrdinal("MessageId")
        _Version = SQLDataReader.GetOrdinal("Version")
        _MessageText = SQLDataReader.GetOrdinal("MessageText")
        _Enabled = SQLDataReader.GetOrdinal("Enabled")
        _CountryId = SQLDataReader.GetOrdinal("CountryId")
      End Sub

      Public ReadOnly Property MessageId() As Integer
        Get
          Return GetInteger(_MessageId)
        End Get
      End Property

      Public ReadOnly Property Version() As String
        Get
          Return GetString(_Version)
        End Get
      End Property

      Public ReadOnly Property MessageText() As String
        Get
          Return GetString(_MessageText)
        End Get
      End Property

      Public ReadOnly Property Enabled() As Boolean
        Get
          Return GetBoolean(_Enabled)
        End Get
      End Property

      Public ReadOnly Property CountryId() As Integer
        Get
          Return GetInteger(_CountryId)
        End Get
      End Property
    End Class

#End Region

    ''' <summary>
    ''' Copies the reader's current row into the model object, so call it only after Read has
    ''' returned True.
    ''' </summary>
    Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.LicenseManager.AdsMessage, ByVal dr As AdsMessageLoadAll)
      With ObjectData
        .MessageId = dr.MessageId
        .Version = dr.Version
        .MessageText = dr.MessageText
        .Enabled = dr.Enabled
        .CountryId = dr.CountryId
      End With
    End Sub

    ''' <summary>
    ''' Returns an open reader that owns its connection. With CommandBehavior.CloseConnection,
    ''' closing the reader also closes the connection, so the caller must close the reader.
    ''' </summary>
    Private Function AdsMessageLoadAll_DR() As SqlDataReader
      Dim conn As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
      Dim comm As SqlCommand = New SqlCommand("AdsMessage_LoadAll", conn)

      comm.CommandType = CommandType.StoredProcedure

      conn.Open()
      Try
        Return comm.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        conn.Close()
        Throw
      End Try
    End Function

    ''' <summary>
    ''' Builds one model object per row, in the order the procedure returns them; with no rows the
    ''' result is an empty list, not Nothing.
    ''' </summary>
    Public Overrides Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.LicenseManager.AdsMessage)
      Dim Messages As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.LicenseManager.AdsMessage)
      Dim dr As AdsMessageLoadAll = Nothing

      Try
        dr = New AdsMessageLoadAll(AdsMessageLoadAll_DR())
        Do While dr.Read
          Dim Message As New GartaNia.Fundamentals.Model.LicenseManager.AdsMessage(DatabaseProvider)
          FillProperties(Message, dr)
          Messages.Add(Message)
        Loop
      Finally
        ' dr stays Nothing when opening the connection or executing the procedure throws, and this
        ' check keeps a NullReferenceException from hiding that original error.
        If dr IsNot Nothing Then
          dr.Close()
        End If
      End Try
      Return Messages
    End Function

#End Region

#Region "[Delete]"

    ''' <summary>
    ''' Runs AdsMessage_Delete for the given id. The affected-row count from ExecuteNonQuery is
    ''' discarded, so a missing id raises no error here.
    ''' </summary>
    Public Overrides Sub Delete(ByVal adsMessageId As Integer)
      Dim conn As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
      Dim comm As SqlCommand = New SqlCommand("AdsMessage_Delete", conn)

      comm.Parameters.Add("@MessageId", SqlDbType.Int).Value = adsMessageId
      comm.CommandType = CommandType.StoredProcedure

      Try
        conn.Open()
        comm.ExecuteNonQuery()
      Finally
        ' Close runs even if Open or the command fails; closing a connection that never opened
        ' does nothing.
        conn.Close()
      End Try
    End Sub

#End Region

#Region "[Save]"

    Public Overrides Function Save(ByVal adsMessage As GartaNia.Fundamentals.Model.LicenseManager.AdsMessage) As Integer
      Dim conn As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
      Dim comm As New SqlCommand("AdsMessage_Save", conn)

      Try
        With adsMessage
          comm.Parameters.Add("@MessageId", SqlDbType.Int).Value = .MessageId
          comm.Parameters.Add("@Version", SqlDbType.NVarChar, 20).Value = .Version
          comm.Parameters.Add("@MessageText", SqlDbType.NVarChar).Value = .MessageText
          comm.Parameters.Add("@Enabled", SqlDbType.Bit).Value = .Enabled
          comm.Parameters.Add("@CountryId", SqlDbType.Int).Value = .CountryId
        End With
        ' A ReturnValue parameter receives the procedure's RETURN value, and its Value is filled
        ' in only after ExecuteNonQuery completes.
        comm.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
        comm.CommandType = CommandType.StoredProcedure

        conn.Open()
        comm.ExecuteNonQuery()
        Return CType(comm.Parameters("@ReturnId").Value, Integer)
      Finally
        conn.Close()
      End Try
    End Function

#End Region

#Region "LoadByCustomer"

#Region "DR"

    Private Class AdsMessageLoadByCustomer
      Inherits Provider.StoredProcedureWrapperBase

      Public Sub New(ByVal dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      Private _MessageId As Integer
      Private _Version As Integer
      Private _MessageText As Integer
      Private _Enabled As Integer
      Private _CountryId As Integer

      Protected Overrides Sub GetOrdinal()
        _MessageId = SQLDataReader.GetOrdinal("MessageId")
        _Version = SQLDataReader.GetOrdinal("Version")
        _MessageText = SQLDataReader.GetOrdinal("MessageText")
        _Enabled = SQLDataReader.GetOrdinal("Enabled")
        _CountryId = SQLDataReader.GetOrdinal("CountryId")
      End Sub

      Public ReadOnly Property MessageId() As Integer
        Get
          Return GetInteger(_MessageId)
        End Get
      End Property

      Public ReadOnly Property Version() As String
        Get
          Return GetString(_Version)
        End Get
      End Property

      Public ReadOnly Property MessageText() As String
        Get
          Return GetString(_MessageText)
        End Get
      End Property

      Public ReadOnly Property Enabled() As Boolean
        Get
          Return GetBoolean(_Enabled)
        End Get
      End Property

      Public ReadOnly Property CountryId() As Integer
        Get
          Return GetInteger(_CountryId)
        End Get
      End Property
    End Class

#End Region

    Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.LicenseManager.AdsMessage, ByVal dr As AdsMessageLoadByCustomer)
      With ObjectData
        .MessageId = dr.MessageId
        .Version = dr.Version
        .MessageText = dr.MessageText
        .Enabled = dr.Enabled
        .CountryId = dr.CountryId
      End With
    End Sub

    ''' <summary>
    ''' Uses the same reader-opening pattern as AdsMessageLoadAll_DR, filtered by a customer name
    ''' declared as NVarChar(200) and a hash declared as VarBinary(50).
    ''' </summary>
    Private Function AdsMessageLoadByCustomer_DR(ByVal customerName As String, ByVal encryptedDatabaseNameHash As Byte()) As SqlDataReader
      Dim conn As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
      Dim comm As SqlCommand = New SqlCommand("AdsMessage_LoadByCustomer", conn)

      With comm.Parameters
        .Add("@CustomerName", SqlDbType.NVarChar, 200).Value = customerName
        .Add("@DatabaseNameHash", SqlDbType.VarBinary, 50).Value = encryptedDatabaseNameHash
      End With
      comm.CommandType = CommandType.StoredProcedure

      conn.Open()
      Try
        Return comm.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        conn.Close()
        Throw
      End Try
    End Function

    ''' <summary>
    ''' Unlike LoadById, this never returns Nothing. If the procedure yields no row, the caller gets
    ''' a freshly constructed message whose properties keep their defaults, and any rows after the
    ''' first are ignored.
    ''' </summary>
    Public Overrides Function LoadByCustomer(ByVal customerName As String, ByVal encryptedDatabaseNameHash As Byte()) As GartaNia.Fundamentals.Model.LicenseManager.AdsMessage
      Dim adsMessage As GartaNia.Fundamentals.Model.LicenseManager.AdsMessage = New GartaNia.Fundamentals.Model.LicenseManager.AdsMessage(DatabaseProvider)
      Dim dr As AdsMessageLoadByCustomer = Nothing

      Try
        dr = New AdsMessageLoadByCustomer(AdsMessageLoadByCustomer_DR(customerName, encryptedDatabaseNameHash))
        If dr.Read Then
          FillProperties(adsMessage, dr)
        End If
      Finally
        If dr IsNot Nothing Then
          dr.Close()
        End If
      End Try

      Return adsMessage
    End Function

#End Region

#Region "LoadById"

#Region "DR"

    Private Class AdsMessageLoadById
      Inherits Provider.StoredProcedureWrapperBase

      Public Sub New(ByVal dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      Private _MessageId As Integer
      Private _Version As Integer
      Private _MessageText As Integer
      Private _Enabled As Integer
      Private _CountryId As Integer

      Protected Overrides Sub GetOrdinal()
        _MessageId = SQLDataReader.GetOrdinal("MessageId")
        _Version = SQLDataReader.GetOrdinal("Version")
        _MessageText = SQLDataReader.GetOrdinal("MessageText")
        _Enabled = SQLDataReader.GetOrdinal("Enabled")
        _CountryId = SQLDataReader.GetOrdinal("CountryId")
      End Sub

      Public ReadOnly Property MessageId() As Integer
        Get
          Return GetInteger(_MessageId)
        End Get
      End Property

      Public ReadOnly Property Version() As String
        Get
          Return GetString(_Version)
        End Get
      End Property

      Public ReadOnly Property MessageText() As String
        Get
          Return GetString(_MessageText)
        End Get
      End Property

      Public ReadOnly Property Enabled() As Boolean
        Get
          Return GetBoolean(_Enabled)
        End Get
      End Property

      Public ReadOnly Property CountryId() As Integer
        Get
          Return GetInteger(_CountryId)
        End Get
      End Property
    End Class

#End Region

    Private Function AdsMessageLoadById_DR(ByVal adsMessageId As Integer) As SqlDataReader
      Dim conn As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
      Dim comm As SqlCommand = New SqlCommand("AdsMessage_LoadById", conn)

      comm.Parameters.Add("@MessageId", SqlDbType.Int).Value = adsMessageId
      comm.CommandType = CommandType.StoredProcedure

      conn.Open()
      Try
        Return comm.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        conn.Close()
        Throw
      End Try
    End Function

    ''' <summary>
    ''' Returns Nothing when no row comes back for the id. Otherwise it fills the new object from
    ''' the first row inline, because no FillProperties overload accepts an AdsMessageLoadById.
    ''' </summary>
    Public Overrides Function LoadById(ByVal adsMessageId As Integer) As GartaNia.Fundamentals.Model.LicenseManager.AdsMessage
      Dim adsMessage As GartaNia.Fundamentals.Model.LicenseManager.AdsMessage = Nothing
      Dim dr As AdsMessageLoadById = Nothing

      Try
        dr = New AdsMessageLoadById(AdsMessageLoadById_DR(adsMessageId))
        If dr.Read Then
          adsMessage = New GartaNia.Fundamentals.Model.LicenseManager.AdsMessage(DatabaseProvider)
          With adsMessage
            .MessageId = dr.MessageId
            .Version = dr.Version
            .MessageText = dr.MessageText
            .Enabled = dr.Enabled
            .CountryId = dr.CountryId
          End With
        End If
      Finally
        If dr IsNot Nothing Then
          dr.Close()
        End If
      End Try
      Return adsMessage
    End Function

#End Region

  End Class

End Namespace
