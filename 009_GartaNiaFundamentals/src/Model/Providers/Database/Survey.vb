' Reads and writes survey records in SQL Server through stored procedures, implementing the survey
' provider over the database provider's connection string. Each public operation opens its own
' SqlConnection. The loaders get a SqlDataReader from a private helper opened with
' CommandBehavior.CloseConnection, wrap it in a matching private class that resolves column
' ordinals, and copy ten columns into LicenseManager.Survey objects built with the same database
' provider. Save and IsShown read the procedure's return value through a ReturnValue parameter,
' while Delete and MarkAsShown only execute. IsShown and MarkAsShown pass the provider's UserId,
' so shown state is kept per survey and per user.
Imports GartaNia.Fundamentals.Model.LicenseManager
Imports Microsoft.Data.SqlClient

Namespace Model.Providers.Database
    Public Class Survey
        Inherits Model.Providers.Survey

        ''' <summary>
        ''' The provider is handed to the base class unchanged; every database member later casts it
        ''' back through DatabaseProvider, so it must be a Database.Provider.
        ''' </summary>
        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Narrows the inherited Provider so its ConnectionString and UserId can be reached;
        ''' DirectCast throws InvalidCastException if this instance was built with any other
        ''' provider type.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider As GartaNia.Fundamentals.Model.Providers.Database.Provider
            Get
                Return DirectCast(Provider, GartaNia.Fundamentals.Model.Providers.Database.Provider)
            End Get
        End Property

        ''' <summary>
        ''' Builds one Survey per row returned by Survey_LoadAll, in the reader's row order; an
        ''' empty result gives an empty list rather than Nothing.
        ''' </summary>
        Public Overrides Function LoadAll() As GartaNiaObjectList(Of Fundamentals.Model.LicenseManager.Survey)

            Dim objectCollection As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.LicenseManager.Survey)

            ' Declared outside the Try and set to Nothing so the Finally block can tell whether
            ' the wrapper was ever created; if SurveyLoadAll_DR throws, there is nothing to close.
            Dim dr As SurveyLoadAll = Nothing
            Try
                dr = New SurveyLoadAll(SurveyLoadAll_DR())
                Do While dr.Read()
                    ' Each row gets a new Survey instance bound to the same database provider, so
                    ' three rows give three independent objects in the list.
                    Dim ObjectData As New GartaNia.Fundamentals.Model.LicenseManager.Survey(DatabaseProvider)
                    FillProperties(ObjectData, dr)
                    objectCollection.Add(ObjectData)
                Loop
            Finally
                ' SurveyLoadAll_DR leaves its connection open and ties it to the reader with
                ' CommandBehavior.CloseConnection, so releasing it depends on this Close, which
                ' the Finally runs even when filling a row throws.
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try

            Return objectCollection
        End Function

        ''' <summary>
        ''' Copies the ten survey columns from the current row onto ObjectData and must only be
        ''' called after Read returned True. The same ten assignments appear in the
        ''' SurveyLoadByCustomer overload and inline in LoadById, so a new column has to be added in
        ''' all three places and in each wrapper's GetOrdinal.
        ''' </summary>
        Private Sub FillProperties(ObjectData As GartaNia.Fundamentals.Model.LicenseManager.Survey, dr As SurveyLoadAll)
            ObjectData.SurveyId = dr.SurveyId
            ObjectData.Version = dr.Version
            ObjectData.MessageText = dr.MessageText
            ObjectData.Enabled = dr.Enabled
            ObjectData.CountryId = dr.CountryId

            ObjectData.AcceptCaption = dr.AcceptCaption
            ObjectData.DeclineCaption = dr.DeclineCaption
            ObjectData.Caption = dr.Caption
            ObjectData.LaterCaption = dr.LaterCaption
            ObjectData.Url = dr.Url

        End Sub

        ''' <summary>
        ''' Opens a connection and returns a live reader over Survey_LoadAll. The open connection
        ''' passes to the caller through the reader, because CommandBehavior.CloseConnection closes
        ''' it when the reader is closed, so callers must close the result as LoadAll does in its
        ''' Finally.
        ''' </summary>
        Private Function SurveyLoadAll_DR() As SqlDataReader
            Dim DBConnection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim DBCommand As New SqlCommand("Survey_LoadAll", DBConnection)

            DBCommand.CommandType = CommandType.StoredProcedure
            DBConnection.Open()

            Return DBCommand.ExecuteReader(System.Data.CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Removes the survey via Survey_Delete. The rows-affected count from ExecuteNonQuery is
        ''' ignored, so this method does not tell a missing id apart from a deleted one. Close in
        ''' the Finally also runs when Open itself failed.
        ''' </summary>
        Public Overrides Sub Delete(ByVal SurveyId As Integer)
            Dim DBConnection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim DBCommand As New SqlCommand("Survey_Delete", DBConnection)
            DBCommand.Parameters.Add("@SurveyId", SqlDbType.Int).Value = SurveyId
            DBCommand.CommandType = CommandType.StoredProcedure
            Try
                DBConnection.Open()
                DBCommand.ExecuteNonQuery()
            Finally
                DBConnection.Close()
            End Try
        End Sub

        Public Overrides Function Save(Survey As GartaNia.Fundamentals.Model.LicenseManager.Survey) As Integer
            Dim DBConnection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim DBCommand As New SqlCommand("Survey_Save", DBConnection)
            Dim Result As Integer
            Try
                With Survey
                    DBCommand.Parameters.Add("@SurveyId", SqlDbType.Int).Value = .SurveyId
                    ' The declared sizes bound what is transmitted for each NVarChar value: 255
                    ' characters for captions, 2048 for the message and URL, 20 for the version. A
                    ' 300-character caption is therefore sent as its first 255 characters.
                    DBCommand.Parameters.Add("@Caption", SqlDbType.NVarChar, 255).Value = .Caption
                    DBCommand.Parameters.Add("@MessageText", SqlDbType.NVarChar, 2048).Value = .MessageText
                    DBCommand.Parameters.Add("@Version", SqlDbType.NVarChar, 20).Value = .Version
                    DBCommand.Parameters.Add("@Url", SqlDbType.NVarChar, 2048).Value = .Url

                    DBCommand.Parameters.Add("@AcceptCaption", SqlDbType.NVarChar, 255).Value = .AcceptCaption
                    DBCommand.Parameters.Add("@DeclineCaption", SqlDbType.NVarChar, 255).Value = .DeclineCaption
                    DBCommand.Parameters.Add("@LaterCaption", SqlDbType.NVarChar, 255).Value = .LaterCaption

                    ' Enabled goes as a Bit, so True and False map to 1 and 0 in the procedure.
                    DBCommand.Parameters.Add("@Enabled", SqlDbType.Bit).Value = .Enabled
                    DBCommand.Parameters.Add("@CountryId", SqlDbType.Int).Value = .CountryId
                End With


                ' The ReturnValue direction captures the procedure's RETURN status rather than a
                ' result set, and the parameter must exist before execution for SqlClient to fill
                ' it.
                DBCommand.Parameters.Add("@ReturnID", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                DBCommand.CommandType = CommandType.StoredProcedure
                DBConnection.Open()
                DBCommand.ExecuteNonQuery()
                ' The value is only populated once ExecuteNonQuery has finished; a procedure that
                ' returns 42 makes Save return 42.
                Result = CType(DBCommand.Parameters("@ReturnID").Value, Integer)

            Finally
                DBConnection.Close()

            End Try
            Return Result
        End Function

        ''' <summary>
        ''' Looks up the survey for a customer name and a hashed database name via
        ''' Survey_LoadByCustomer. Unlike LoadById it does not return Nothing when no row matches;
        ''' the caller then gets a new Survey holding only what its constructor sets, so emptiness
        ''' must be judged from its fields. Only the first row is read and any further rows are
        ''' ignored.
        ''' </summary>
        Public Overrides Function LoadByCustomer(customerName As String, encryptedDatabaseNameHash As Byte()) As GartaNia.Fundamentals.Model.LicenseManager.Survey

            Dim ObjectData As New GartaNia.Fundamentals.Model.LicenseManager.Survey(DatabaseProvider)
            Dim dr As SurveyLoadByCustomer = Nothing
            Try
                dr = New SurveyLoadByCustomer(SurveyLoadByCustomer_DR(customerName, encryptedDatabaseNameHash))
                If (dr.Read()) Then

                    FillProperties(ObjectData, dr)
                End If
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try

            Return ObjectData
        End Function

        ''' <summary>
        ''' Same copy as the SurveyLoadAll overload. A separate overload exists because the wrappers
        ''' are distinct types and each declares these properties itself.
        ''' </summary>
        Private Sub FillProperties(ObjectData As GartaNia.Fundamentals.Model.LicenseManager.Survey, dr As SurveyLoadByCustomer)
            ObjectData.SurveyId = dr.SurveyId
            ObjectData.Version = dr.Version
            ObjectData.MessageText = dr.MessageText
            ObjectData.Enabled = dr.Enabled
            ObjectData.CountryId = dr.CountryId

            ObjectData.AcceptCaption = dr.AcceptCaption
            ObjectData.DeclineCaption = dr.DeclineCaption
            ObjectData.Caption = dr.Caption
            ObjectData.LaterCaption = dr.LaterCaption
            ObjectData.Url = dr.Url
        End Sub

        ''' <summary>
        ''' Binds the customer name as NVarChar(200) and the hash bytes as VarBinary(50), then
        ''' returns an open reader that owns its connection through CommandBehavior.CloseConnection;
        ''' LoadByCustomer closes it in its Finally.
        ''' </summary>
        Private Function SurveyLoadByCustomer_DR(customerName As String, encryptedDatabaseNameHash As Byte()) As SqlDataReader
            Dim DBConnection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim DBCommand As New SqlCommand("Survey_LoadByCustomer", DBConnection)
            With DBCommand.Parameters
                .Add("@CustomerName", SqlDbType.NVarChar, 200).Value = customerName
                .Add("@DatabaseNameHash", SqlDbType.VarBinary, 50).Value = encryptedDatabaseNameHash
            End With

            DBCommand.CommandType = CommandType.StoredProcedure
            DBConnection.Open()

            Return DBCommand.ExecuteReader(System.Data.CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Returns Nothing when Survey_LoadById yields no row, and a filled Survey from the first
        ''' row otherwise.
        ''' </summary>
        Public Overrides Function LoadById(SurveyId As Integer) As GartaNia.Fundamentals.Model.LicenseManager.Survey
            Dim ObjectData As GartaNia.Fundamentals.Model.LicenseManager.Survey = Nothing
            Dim dr As SurveyLoadById = Nothing
            Try
                dr = New SurveyLoadById(SurveyLoadById_DR(SurveyId))
                If dr.Read() Then
                    ' The object is created only after Read succeeds, which is what keeps the
                    ' not-found result Nothing instead of an empty Survey.
                    ObjectData = New GartaNia.Fundamentals.Model.LicenseManager.Survey(DatabaseProvider)
                    ObjectData.SurveyId = dr.SurveyId
                    ObjectData.Version = dr.Version
                    ObjectData.MessageText = dr.MessageText
                    ObjectData.Enabled = dr.Enabled
                    ObjectData.CountryId = dr.CountryId

                    ObjectData.AcceptCaption = dr.AcceptCaption
                    ObjectData.DeclineCaption = dr.DeclineCaption
                    ObjectData.Caption = dr.Caption
                    ObjectData.LaterCaption = dr.LaterCaption
                    ObjectData.Url = dr.Url
                End If
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try
            Return ObjectData
        End Function

        ''' <summary>
        ''' Follows the other reader helpers: the caller owns the returned reader and, through
        ''' CommandBehavior.CloseConnection, its connection.
        ''' </summary>
        Private Function SurveyLoadById_DR(SurveyId As Integer) As SqlDataReader
            Dim DBConnection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim DBCommand As New SqlCommand("Survey_LoadById", DBConnection)
            DBCommand.Parameters.Add("@SurveyId", SqlDbType.Int).Value = SurveyId
            DBCommand.CommandType = CommandType.StoredProcedure
            DBConnection.Open()
            Return DBCommand.ExecuteReader(System.Data.CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Private wrapper over the Survey_LoadAll reader. The base class receives the reader, the
        ''' GetOrdinal override resolves each column name to a position, and the typed properties
        ''' read the current row at those positions. The two classes below repeat this for the other
        ''' procedures, so all three expect the same ten column names.
        ''' </summary>
        Private Class SurveyLoadAll
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Each field holds a column position in the result set, not a value, which is why all
            ''' are Integer even where the column is text or a flag.
            ''' </summary>
            Private _SurveyId As Integer
            Private _Version As Integer
            Private _MessageText As Integer
            Private _Enabled As Integer
            Private _CountryId As Integer
            Private _Url As Integer
            Private _AcceptCaption As Integer
            Private _DeclineCaption As Integer
            Private _LaterCaption As Integer
            Private _Caption As Integer

            Public Sub New(dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub
            ''' <summary>
            ''' Looks every column up by name once, so the per-row getters avoid name lookups;
            ''' SqlDataReader.GetOrdinal throws IndexOutOfRangeException if the procedure stops
            ''' returning one of these columns.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _SurveyId = GartaNiaDB.SQLDataReader.GetOrdinal("SurveyId")
                _Version = GartaNiaDB.SQLDataReader.GetOrdinal("Version")
                _MessageText = GartaNiaDB.SQLDataReader.GetOrdinal("MessageText")
                _Enabled = GartaNiaDB.SQLDataReader.GetOrdinal("Enabled")
                _CountryId = GartaNiaDB.SQLDataReader.GetOrdinal("CountryId")
                _Url = GartaNiaDB.SQLDataReader.GetOrdinal("Url")
                _AcceptCaption = GartaNiaDB.SQLDataReader.GetOrdinal("AcceptCaption")
                _DeclineCaption = GartaNiaDB.SQLDataReader.GetOrdinal("DeclineCaption")
                _LaterCaption = GartaNiaDB.SQLDataReader.GetOrdinal("LaterCaption")
                _Caption = GartaNiaDB.SQLDataReader.GetOrdinal("Caption")

            End Sub

            ''' <summary>
            ''' Reads at the cached ordinal from whichever row the reader is currently on, so it is
            ''' only meaningful between a successful Read and Close.
            ''' </summary>
            Public ReadOnly Property SurveyId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_SurveyId)
                End Get
            End Property

            Public ReadOnly Property Version As String
                Get
                    Return GartaNiaDB.GetString(_Version)
                End Get
            End Property

            Public ReadOnly Property MessageText As String
                Get
                    Return GartaNiaDB.GetString(_MessageText)
                End Get
            End Property

            Public ReadOnly Property Enabled As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Enabled)
                End Get
            End Property

            Public ReadOnly Property CountryId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CountryId)
                End Get
            End Property

            Public ReadOnly Property Caption As String
                Get
                    Return GartaNiaDB.GetString(_Caption)
                End Get
            End Property

            Public ReadOnly Property AcceptCaption As String
                Get
                    Return GartaNiaDB.GetString(_AcceptCaption)
                End Get
            End Property

            Public ReadOnly Property DeclineCaption As String
                Get
                    Return GartaNiaDB.GetString(_DeclineCaption)
                End Get
            End Property

            Public ReadOnly Property LaterCaption As String
                Get
                    Return GartaNiaDB.GetString(_LaterCaption)
                End Get
            End Property

            Public ReadOnly Property Url As String
                Get
                    Return GartaNiaDB.GetString(_Url)
                End Get
            End Property


        End Class

        ''' <summary>
        ''' Same shape as SurveyLoadAll, bound to the Survey_LoadByCustomer result set.
        ''' </summary>
        Private Class SurveyLoadByCustomer
            Inherits Provider.StoredProcedureWrapperBase

            Private _SurveyId As Integer
            Private _Version As Integer
            Private _MessageText As Integer
            Private _Enabled As Integer
            Private _CountryId As Integer
            Private _Url As Integer
            Private _AcceptCaption As Integer
            Private _DeclineCaption As Integer
            Private _LaterCaption As Integer
            Private _Caption As Integer

            Public Sub New(dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub
            ''' <summary>
            ''' Fails the same way as the other wrappers when any of the ten names is absent from
            ''' this procedure's result.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _SurveyId = GartaNiaDB.SQLDataReader.GetOrdinal("SurveyId")
                _Version = GartaNiaDB.SQLDataReader.GetOrdinal("Version")
                _MessageText = GartaNiaDB.SQLDataReader.GetOrdinal("MessageText")
                _Enabled = GartaNiaDB.SQLDataReader.GetOrdinal("Enabled")
                _CountryId = GartaNiaDB.SQLDataReader.GetOrdinal("CountryId")
                _Url = GartaNiaDB.SQLDataReader.GetOrdinal("Url")
                _AcceptCaption = GartaNiaDB.SQLDataReader.GetOrdinal("AcceptCaption")
                _DeclineCaption = GartaNiaDB.SQLDataReader.GetOrdinal("DeclineCaption")
                _LaterCaption = GartaNiaDB.SQLDataReader.GetOrdinal("LaterCaption")
                _Caption = GartaNiaDB.SQLDataReader.GetOrdinal("Caption")

            End Sub

            Public ReadOnly Property SurveyId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_SurveyId)
                End Get
            End Property

            Public ReadOnly Property Version As String
                Get
                    Return GartaNiaDB.GetString(_Version)
                End Get
            End Property

            Public ReadOnly Property MessageText As String
                Get
                    Return GartaNiaDB.GetString(_MessageText)
                End Get
            End Property

            Public ReadOnly Property Enabled As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Enabled)
                End Get
            End Property

            Public ReadOnly Property CountryId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CountryId)
                End Get
            End Property

            Public ReadOnly Property Caption As String
                Get
                    Return GartaNiaDB.GetString(_Caption)
                End Get
            End Property

            Public ReadOnly Property AcceptCaption As String
                Get
                    Return GartaNiaDB.GetString(_AcceptCaption)
                End Get
            End Property

            Public ReadOnly Property DeclineCaption As String
                Get
                    Return GartaNiaDB.GetString(_DeclineCaption)
                End Get
            End Property

            Public ReadOnly Property LaterCaption As String
                Get
                    Return GartaNiaDB.GetString(_LaterCaption)
                End Get
            End Property

            Public ReadOnly Property Url As String
                Get
                    Return GartaNiaDB.GetString(_Url)
                End Get
            End Property


        End Class

        ''' <summary>
        ''' Same shape again, for Survey_LoadById; LoadById reads its properties directly instead of
        ''' through a FillProperties overload.
        ''' </summary>
        Private Class SurveyLoadById
            Inherits Provider.StoredProcedureWrapperBase

            Private _SurveyId As Integer
            Private _Version As Integer
            Private _MessageText As Integer
            Private _Enabled As Integer
            Private _CountryId As Integer
            Private _Url As Integer
            Private _AcceptCaption As Integer
            Private _DeclineCaption As Integer
            Private _LaterCaption As Integer
            Private _Caption As Integer

            Public Sub New(dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub
            ''' <summary>
            ''' The column names must match the other two wrappers, because LoadById assigns the
            ''' same ten Survey properties.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _SurveyId = GartaNiaDB.SQLDataReader.GetOrdinal("SurveyId")
                _Version = GartaNiaDB.SQLDataReader.GetOrdinal("Version")
                _MessageText = GartaNiaDB.SQLDataReader.GetOrdinal("MessageText")
                _Enabled = GartaNiaDB.SQLDataReader.GetOrdinal("Enabled")
                _CountryId = GartaNiaDB.SQLDataReader.GetOrdinal("CountryId")
                _Url = GartaNiaDB.SQLDataReader.GetOrdinal("Url")
                _AcceptCaption = GartaNiaDB.SQLDataReader.GetOrdinal("AcceptCaption")
                _DeclineCaption = GartaNiaDB.SQLDataReader.GetOrdinal("DeclineCaption")
                _LaterCaption = GartaNiaDB.SQLDataReader.GetOrdinal("LaterCaption")
                _Caption = GartaNiaDB.SQLDataReader.GetOrdinal("Caption")

            End Sub

            Public ReadOnly Property SurveyId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_SurveyId)
                End Get
            End Property

            Public ReadOnly Property Version As String
                Get
                    Return GartaNiaDB.GetString(_Version)
                End Get
            End Property

            Public ReadOnly Property MessageText As String
                Get
                    Return GartaNiaDB.GetString(_MessageText)
                End Get
            End Property

            Public ReadOnly Property Enabled As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Enabled)
                End Get
            End Property

            Public ReadOnly Property CountryId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CountryId)
                End Get
            End Property

            Public ReadOnly Property Caption As String
                Get
                    Return GartaNiaDB.GetString(_Caption)
                End Get
            End Property

            Public ReadOnly Property AcceptCaption As String
                Get
                    Return GartaNiaDB.GetString(_AcceptCaption)
                End Get
            End Property

            Public ReadOnly Property DeclineCaption As String
                Get
                    Return GartaNiaDB.GetString(_DeclineCaption)
                End Get
            End Property

            Public ReadOnly Property LaterCaption As String
                Get
                    Return GartaNiaDB.GetString(_LaterCaption)
                End Get
            End Property

            Public ReadOnly Property Url As String
                Get
                    Return GartaNiaDB.GetString(_Url)
                End Get
            End Property


        End Class

        ''' <summary>
        ''' Asks Survey_IsShown whether the survey has been shown to the provider's current user and
        ''' converts its integer return value to Boolean: 0 becomes False, and any other value, such
        ''' as 1, becomes True.
        ''' </summary>
        Public Overrides Function IsShown(surveyId As Integer) As Boolean

            Dim DBConnection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim DBCommand As New SqlCommand("Survey_IsShown", DBConnection)
            ' The False default is never returned after a failure, because an exception from Open
            ' or the execution propagates once the Finally has closed the connection.
            Dim Result As Boolean = False
            Try

                DBCommand.Parameters.Add("@surveyId", SqlDbType.Int).Value = surveyId
                ' The user comes from the provider rather than a parameter, so the answer depends
                ' on which user the provider was set up for.
                DBCommand.Parameters.Add("@userId", SqlDbType.Int).Value = DatabaseProvider.UserId

                DBCommand.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                DBCommand.CommandType = CommandType.StoredProcedure

                DBConnection.Open()
                DBCommand.ExecuteNonQuery()

                Result = CType(DBCommand.Parameters("@ReturnId").Value, Boolean)
            Finally
                DBConnection.Close()
            End Try
            Return Result

        End Function

        ''' <summary>
        ''' Records through Survey_MarkAsShown that the provider's current user has seen the survey;
        ''' it is the write side of IsShown, which queries the same surveyId and userId pair.
        ''' </summary>
        Public Overrides Sub MarkAsShown(surveyId As Integer)

            Dim DBConnection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim DBCommand As New SqlCommand("Survey_MarkAsShown", DBConnection)
            Try
                DBCommand.Parameters.Add("@surveyId", SqlDbType.Int).Value = surveyId
                ' Must use the same UserId source as IsShown, or a survey marked here would not be
                ' found as shown there.
                DBCommand.Parameters.Add("@userId", SqlDbType.Int).Value = DatabaseProvider.UserId
                DBCommand.CommandType = CommandType.StoredProcedure
                DBConnection.Open()
                DBCommand.ExecuteNonQuery()
            Finally
                DBConnection.Close()
            End Try
        End Sub


    End Class
End Namespace
