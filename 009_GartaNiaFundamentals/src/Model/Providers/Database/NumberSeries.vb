' Reads and writes number series records through SQL Server stored procedures and maps result rows
' onto Model.NumberSeries objects. LoadById and LoadByType get a SqlDataReader from a private _DR
' helper and wrap it in a private column-mapping class. Each row is copied into a new model object
' through the matching FillProperties overload, and the wrapper is closed in a Finally block.
' Save, Delete, CheckName, CheckNameEquation and IsUse each open their own connection, run one
' procedure, and read its return value where there is one. Delete calls IsUse first and throws
' instead of deleting a series that the procedure reports as in use.
Imports Microsoft.Data.SqlClient
Imports System.Data
Imports System.Text
Imports CommonEnums
Imports GartaNia.Fundamentals.Exceptions

Namespace Model.Providers.Database

   ''' <summary>
   ''' Database implementation of the Providers.NumberSeries operations. It keeps no state of its
   ''' own beyond the provider passed to the base constructor, and every call builds a fresh
   ''' connection from that provider's ConnectionString.
   ''' </summary>
   Public Class NumberSeries
      Inherits Providers.NumberSeries

      ''' <summary>
      ''' Casts the base class's Provider back to the database Provider. This gives access to
      ''' ConnectionString and hands the same provider instance to every model object created here.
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
      ''' Returns one model object for each row NumberSeries_LoadByType yields, in the procedure's
      ''' row order. When there are no rows, the result is an empty list, not Nothing.
      ''' </summary>
      Public Overrides Function LoadByType(ByVal type As Model.NumberSeries.NumberSeriesType) As GartaNiaObjectList(Of Model.NumberSeries)
         Dim objects As GartaNiaObjectList(Of Model.NumberSeries) = New GartaNiaObjectList(Of Model.NumberSeries)
         Dim dr As NumberSeriesLoadByType

         Try
            ' If the _DR helper throws, dr is never assigned. The Finally guard then skips Close.
            dr = New NumberSeriesLoadByType(NumberSeriesLoadByType_DR(type))
            Do While dr.Read()
               ' The model constructor needs the type up front, and FillProperties later sets Type
               ' again from the same column. The column is read as an Integer, and CType turns it
               ' into the enum without checking that the value is a defined member.
               Dim ObjectData As Model.NumberSeries = New Global.GartaNia.Fundamentals.Model.NumberSeries(DatabaseProvider, CType(dr.Type, Model.NumberSeries.NumberSeriesType))
               FillProperties(ObjectData, dr)
               objects.Add(ObjectData)
            Loop
         Finally
            If dr IsNot Nothing Then dr.Close()
         End Try
         Return objects
      End Function

      ''' <summary>
      ''' Deletion is refused for a series still in use. IsUse runs first on its own connection, and
      ''' only a False result lets NumberSeries_Delete execute.
      ''' </summary>
      Public Overrides Sub Delete(ByVal numberSeriesId As Integer)
         Dim conn As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
         Dim cmd As SqlCommand = New SqlCommand("NumberSeries_Delete", conn)

         Try
            ' This throw happens before conn.Open. The Finally block then calls Close on a
            ' connection that was never opened, which SqlConnection accepts without error.
            If IsUse(numberSeriesId) Then Throw New ObjectIsUsed

            cmd.Parameters.Add("@numberSeriesId", SqlDbType.Int).Value = numberSeriesId
            cmd.CommandType = CommandType.StoredProcedure
            conn.Open()
            cmd.ExecuteNonQuery()
         Finally
            conn.Close()
         End Try

      End Sub

      ''' <summary>
      ''' Returns Nothing when the procedure yields no row, because ObjectData is only assigned
      ''' inside the If. If several rows come back, only the first is used.
      ''' </summary>
      Public Overrides Function LoadById(ByVal numberSeriesId As Integer) As Model.NumberSeries
         Dim ObjectData As Model.NumberSeries
         Dim dr As NumberSeriesLoadById

         Try
            dr = New NumberSeriesLoadById(NumberSeriesLoadById_DR(numberSeriesId))
            If dr.Read() Then
               ObjectData = New Global.GartaNia.Fundamentals.Model.NumberSeries(DatabaseProvider, CType(dr.Type, Model.NumberSeries.NumberSeriesType))
               FillProperties(ObjectData, dr)
            End If
         Finally
            If dr IsNot Nothing Then dr.Close()
         End Try
         Return ObjectData
      End Function

      ''' <summary>
      ''' Both FillProperties overloads copy the same five columns. They are separate because each
      ''' wrapper class declares its own properties rather than inheriting them from
      ''' StoredProcedureWrapperBase.
      ''' </summary>
      Private Sub FillProperties(ByVal ObjectData As Model.NumberSeries, ByVal dr As NumberSeriesLoadById)
         ObjectData.NumberSeriesId = dr.NumberSeriesId
         ObjectData.DisplayName = dr.DisplayName
         ObjectData.Equation = dr.Equation
         ObjectData.Type = CType(dr.Type, Model.NumberSeries.NumberSeriesType)
         ObjectData.NextNumber = dr.NextNumber
      End Sub

      Private Sub FillProperties(ByVal ObjectData As Model.NumberSeries, ByVal dr As NumberSeriesLoadByType)
         ObjectData.NumberSeriesId = dr.NumberSeriesId
         ObjectData.DisplayName = dr.DisplayName
         ObjectData.Equation = dr.Equation
         ObjectData.Type = CType(dr.Type, Model.NumberSeries.NumberSeriesType)
         ObjectData.NextNumber = dr.NextNumber
      End Sub

      Public Overrides Function Save(ByVal numberSeries As Model.NumberSeries) As Integer
         Dim conn As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
         Dim cmd As SqlCommand = New SqlCommand("NumberSeries_Save", conn)

         Try
            cmd.Parameters.Add("@NumberSeriesId", SqlDbType.Int).Value = numberSeries.NumberSeriesId
            ' The 50- and 30-character sizes are the same ones CheckName and CheckNameEquation use
            ' for DisplayName and Equation.
            cmd.Parameters.Add("@DisplayName", SqlDbType.NVarChar, 50).Value = numberSeries.DisplayName
            cmd.Parameters.Add("@Equation", SqlDbType.NVarChar, 30).Value = numberSeries.Equation
            cmd.Parameters.Add("@NextNumber", SqlDbType.Int).Value = numberSeries.NextNumber
            cmd.Parameters.Add("@Type", SqlDbType.Int).Value = numberSeries.Type
            cmd.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            cmd.CommandType = CommandType.StoredProcedure
            conn.Open()
            cmd.ExecuteNonQuery()
            ' A ReturnValue parameter is only filled once ExecuteNonQuery has finished, so it is
            ' read after that call. The cast fails if the procedure returns no value.
            Return CInt(cmd.Parameters("@ReturnId").Value)
         Finally
            conn.Close()
         End Try

      End Function

      ''' <summary>
      ''' Opens a connection and passes its ownership to the returned reader. Under
      ''' CommandBehavior.CloseConnection, closing the reader also closes the connection, so every
      ''' caller must close what it gets back.
      ''' </summary>
      Private Function NumberSeriesLoadById_DR(ByVal numberSeriesId As Integer) As SqlDataReader
         Dim conn As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
         Dim cmd As SqlCommand = New Sqlcommand("NumberSeries_LoadById", conn)
         cmd.CommandType = CommandType.StoredProcedure
         cmd.Parameters.Add("@numberSeriesId", SqlDbType.Int).Value = NumberSeriesId
         conn.Open()
         Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
      End Function


      Private Function NumberSeriesLoadByType_DR(ByVal type As Model.NumberSeries.NumberSeriesType) As SqlDataReader
         Dim conn As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
         Dim cmd As SqlCommand = New SqlCommand("NumberSeries_LoadByType", conn)
         cmd.CommandType = CommandType.StoredProcedure
         cmd.Parameters.Add("@type", SqlDbType.Int).Value = type
         conn.Open()
         Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
      End Function


      ''' <summary>
      ''' Converts the procedure's return value with CBool, so any non-zero value gives True and
      ''' zero gives False. The series id is sent along with the name, and NumberSeries_CheckName
      ''' alone decides what the result means.
      ''' </summary>
      Public Overrides Function CheckName(ByVal numberSeriesId As Integer, ByVal displayName As String) As Boolean
         Dim conn As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
         Dim cmd As SqlCommand = New SqlCommand("NumberSeries_CheckName", conn)

         Try
            cmd.Parameters.Add("@NumberSeriesId ", SqlDbType.Int).Value = numberSeriesId
            cmd.Parameters.Add("@DisplayName", SqlDbType.NVarChar, 50).Value = displayName
            cmd.Parameters.Add("@ReturnResult", SqlDbType.Bit).Direction = ParameterDirection.ReturnValue
            cmd.CommandType = CommandType.StoredProcedure
            conn.Open()
            cmd.ExecuteNonQuery()
            Return CBool(cmd.Parameters("@ReturnResult").Value)
         Finally
            conn.Close()
         End Try
      End Function

      Public Overrides Function CheckNameEquation(ByVal numberSeriesId As Integer, ByVal equation As String) As Boolean
         Dim conn As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
         Dim cmd As SqlCommand = New SqlCommand("NumberSeries_CheckNameEquation", conn)

         Try
            cmd.Parameters.Add("@NumberSeriesId ", SqlDbType.Int).Value = numberSeriesId
            cmd.Parameters.Add("@Equation", SqlDbType.NVarChar, 30).Value = equation
            cmd.Parameters.Add("@ReturnResult", SqlDbType.Bit).Direction = ParameterDirection.ReturnValue
            cmd.CommandType = CommandType.StoredProcedure
            conn.Open()
            cmd.ExecuteNonQuery()
            Return CBool(cmd.Parameters("@ReturnResult").Value)
         Finally
            conn.Close()
         End Try
      End Function


      ''' <summary>
      ''' Delete depends on this check. The return value is read after Finally has closed the
      ''' connection, which works because the parameter keeps the value ExecuteNonQuery set. CBool
      ''' maps any non-zero value to True.
      ''' </summary>
      Public Overrides Function IsUse(ByVal numberSeriesId As Integer) As Boolean
         Dim conn As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
         Dim cmd As SqlCommand = New SqlCommand("NumberSeries_InUse", conn)
         Try
            cmd.Parameters.Add("@NumberSeriesId", SqlDbType.Int).Value = numberSeriesId
            cmd.Parameters.Add("@ReturnResult", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            cmd.CommandType = CommandType.StoredProcedure
            conn.Open()
            cmd.ExecuteNonQuery()
         Finally
            conn.Close()
         End Try
         Return CBool(cmd.Parameters("@ReturnResult").Value)
      End Function

#Region "Private Class NumberSeriesLoadById"
      ''' <summary>
      ''' Typed view over the NumberSeries_LoadById result set. It stores the position of each
      ''' column once and exposes each column through a read-only property.
      ''' </summary>
      Private Class NumberSeriesLoadById
         Inherits Provider.StoredProcedureWrapperBase

         Public Sub New(ByVal dataReader As SqlDataReader)
            MyBase.New(dataReader)
         End Sub

         ''' <summary>
         ''' These fields hold column ordinals, not data, which is why they are all Int32 whatever
         ''' the column's own type.
         ''' </summary>
         Private _NumberSeriesId As Int32
         Private _DisplayName As Int32
         Private _Equation As Int32
         Private _NextNumber As Int32
         Private _Type As Int32

         ''' <summary>
         ''' Looks up each column by name and stores its position in the matching field, so the
         ''' property getters read by index. Renaming a column in the procedure's result means
         ''' changing the name string here as well.
         ''' </summary>
         Protected Overrides Sub GetOrdinal()
            _NumberSeriesId = GartaNiaDB.SQLDataReader.GetOrdinal("NumberSeriesId")
            _DisplayName = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayName")
            _Equation = GartaNiaDB.SQLDataReader.GetOrdinal("Equation")
            _NextNumber = GartaNiaDB.SQLDataReader.GetOrdinal("NextNumber")
            _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
         End Sub

#Region "Properties"
         Public ReadOnly Property NumberSeriesId() As Integer
            Get
               Return GartaNiaDB.GetInteger(_NumberSeriesId)
            End Get
         End Property

         Public ReadOnly Property DisplayName() As String
            Get
               Return GartaNiaDB.GetString(_DisplayName)
            End Get
         End Property

         Public ReadOnly Property Equation() As String
            Get
               Return GartaNiaDB.GetString(_Equation)
            End Get
         End Property

         Public ReadOnly Property NextNumber() As Integer
            Get
               Return GartaNiaDB.GetInteger(_NextNumber)
            End Get
         End Property

         ''' <summary>
         ''' Returned as a plain Integer. The caller converts it to NumberSeriesType.
         ''' </summary>
         Public ReadOnly Property Type() As Integer
            Get
               Return GartaNiaDB.GetInteger(_Type)
            End Get
         End Property
#End Region

      End Class
#End Region

#Region "Private Class NumberSeriesLoadByType"
      ''' <summary>
      ''' Same five columns and mapping as NumberSeriesLoadById, but bound to the
      ''' NumberSeries_LoadByType result. A column change must be made in both classes.
      ''' </summary>
      Private Class NumberSeriesLoadByType
         Inherits Provider.StoredProcedureWrapperBase

         Public Sub New(ByVal dataReader As SqlDataReader)
            MyBase.New(dataReader)
         End Sub


         Private _NumberSeriesId As Int32
         Private _DisplayName As Int32
         Private _Equation As Int32
         Private _NextNumber As Int32
         Private _Type As Int32

         ''' <summary>
         ''' Resolves the same column names as NumberSeriesLoadById.GetOrdinal and stores their
         ''' positions for the getters below.
         ''' </summary>
         Protected Overrides Sub GetOrdinal()
            _NumberSeriesId = GartaNiaDB.SQLDataReader.GetOrdinal("NumberSeriesId")
            _DisplayName = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayName")
            _Equation = GartaNiaDB.SQLDataReader.GetOrdinal("Equation")
            _NextNumber = GartaNiaDB.SQLDataReader.GetOrdinal("NextNumber")
            _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
         End Sub

#Region "Properties"
         Public ReadOnly Property NumberSeriesId() As Integer
            Get
               Return GartaNiaDB.GetInteger(_NumberSeriesId)
            End Get
         End Property

         Public ReadOnly Property DisplayName() As String
            Get
               Return GartaNiaDB.GetString(_DisplayName)
            End Get
         End Property

         Public ReadOnly Property Equation() As String
            Get
               Return GartaNiaDB.GetString(_Equation)
            End Get
         End Property

         Public ReadOnly Property NextNumber() As Integer
            Get
               Return GartaNiaDB.GetInteger(_NextNumber)
            End Get
         End Property

         Public ReadOnly Property Type() As Integer
            Get
               Return GartaNiaDB.GetInteger(_Type)
            End Get
         End Property
#End Region

      End Class
#End Region

   End Class

End Namespace
