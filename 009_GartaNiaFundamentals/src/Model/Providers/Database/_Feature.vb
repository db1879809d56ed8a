' Database side of feature handling, in two provider classes that each build a stored procedure
' command, open a connection, execute it and close it. Feature records and queries, for the
' provider's current UserId, which features have been shown, and lets every exception reach the
' caller. FeatureTrack sends feature usage to Feature_Track, checks for, loads and deletes rows of
' earlier weeks (feature, week, count), and transfers one such row either with a customer name and
' database-name hash or with an installation id. Its failures are logged through
' LogException.LogFromServer. Track, ExistPreviousWeeks, DeletePreviousWeeks and LoadPreviousWeeks
' then carry on, while both TransferFeatureTrack overloads rethrow.
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Model.Providers
Imports System.Data.SqlDbType
Imports GartaNia.fundamentals.Model.Log

Namespace Model.Providers.Database
    Public Class Feature
        Inherits Providers.Feature

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Private ReadOnly Property DatabaseProvider() As Provider
            Get
                Return provider
            End Get
        End Property

        ''' <summary>
        ''' Takes a plain Integer id, unlike NeedShowFeatureAd which takes the enum; the user is the
        ''' provider's UserId, not an argument.
        ''' </summary>
        Public Overrides Sub MarkFeatureShown(feature As Integer)
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New SqlCommand("Feature_MarkFeatureShown", cn)

            Try
                cm.Parameters.Add("@featureId", SqlDbType.Int).Value = feature
                cm.Parameters.Add("@userId", SqlDbType.Int).Value = DatabaseProvider.UserId

                cm.CommandType = CommandType.StoredProcedure

                cn.Open()

                cm.ExecuteNonQuery()

            Finally
                cn.Close()
            End Try
        End Sub

        Public Overrides Function NeedShowFeatureAd(feature As Model.Feature.FeatureEnum) As Boolean
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New SqlCommand("Feature_NeedShowFeatureAd", cn)

            ' Exceptions propagate, so this False default is returned only when the command
            ' succeeds and the value is then assigned.
            Dim returnVar As Boolean = False

            Try
                cm.Parameters.Add("@featureId", SqlDbType.Int).Value = CInt(feature)
                cm.Parameters.Add("@userId", SqlDbType.Int).Value = DatabaseProvider.UserId
                cm.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

                cm.CommandType = CommandType.StoredProcedure

                cn.Open()

                cm.ExecuteNonQuery()
                ' The integer return value converts implicitly to Boolean: 0 means False, any
                ' other value True.
                returnVar = cm.Parameters("@ReturnId").Value

            Finally
                cn.Close()
            End Try

            Return returnVar
        End Function

        Public Overrides Function LoadShownFeatures() As GartaNiaObjectList(Of Integer)
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New SqlCommand("Feature_LoadShownFeatures", cn)

            Dim returnVar As New GartaNiaObjectList(Of Integer)

            Try
                cm.Parameters.Add("@userId", SqlDbType.Int).Value = DatabaseProvider.UserId
                cm.CommandType = CommandType.StoredProcedure

                cn.Open()

                Dim dr = cm.ExecuteReader()

                Dim list As New GartaNiaObjectList(Of Integer)

                While dr.Read()
                    ' Only the first column of each row is read and converted to Integer; a row
                    ' whose first column holds 7 adds 7 to the list.
                    list.Add(CInt(dr(0)))
                End While

                ' The list is assigned only after every row is read; a failure during the read
                ' propagates and nothing is returned.
                returnVar = list
            Finally
                cn.Close()
            End Try

            Return returnVar
        End Function

    End Class


    Public Class FeatureTrack
        Inherits Providers.FeatureTrack

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Private ReadOnly Property DatabaseProvider() As Provider
            Get
                Return provider
            End Get
        End Property

        ''' <summary>
        ''' A failure is logged and not rethrown, so the caller continues.
        ''' </summary>
        Public Overrides Sub Track(featureId As Model.Feature.FeatureEnum)
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New SqlCommand("Feature_Track", cn)

            Try
                ' The enum is sent as SmallInt, so its value must fit in -32768 to 32767.
                cm.Parameters.Add("@Feature", SqlDbType.SmallInt).Value = CType(featureId, Integer)
                cm.CommandType = CommandType.StoredProcedure

                cn.Open()

                cm.ExecuteNonQuery()
                ' Closed explicitly on success; the Finally check closes again only if an
                ' exception left the connection open.
                cn.Close()
            Catch ex As Exception
                GartaNia.Fundamentals.Model.Log.LogException.LogFromServer(DatabaseProvider, ex.ToString, True)
            Finally
                If cn.State = ConnectionState.Open Then cn.Close()
            End Try
        End Sub

        Public Overrides Function ExistPreviousWeeks() As Boolean
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New SqlCommand("Feature_ExistPreviousWeeks", cn)

            Try
                ' The result comes back as the procedure's RETURN value, not as a result set.
                cm.Parameters.Add("@existPreviousWeek", SqlDbType.Bit).Direction = ParameterDirection.ReturnValue
                cm.CommandType = CommandType.StoredProcedure

                cn.Open()

                cm.ExecuteNonQuery()
                cn.Close()
                ' Read after the explicit Close, which works because return parameters are filled
                ' when ExecuteNonQuery completes.
                Return cm.Parameters("@existPreviousWeek").Value()
            Catch ex As Exception
                GartaNia.Fundamentals.Model.Log.LogException.LogFromServer(DatabaseProvider, ex.ToString, True)
                ' On any failure the method logs and returns False, the same answer as when there
                ' are no earlier weeks.
                Return False
            Finally
                If cn.State = ConnectionState.Open Then cn.Close()
            End Try
        End Function

        ''' <summary>
        ''' Sends one row identified by customer name and database-name hash with InstallationId
        ''' fixed at 0; the other overload sends an installation id instead, with an empty name and
        ''' a null hash.
        ''' </summary>
        Public Overrides Function TransferFeatureTrack(featureTrack As Model.FeatureTrack.FeatureTrack, customerName As String, dataBaseName() As Byte) As Boolean

            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New SqlCommand("Feature_Track_Transfer", cn)

            Try
                With cm.Parameters
                    .Add("@Feature", SqlDbType.SmallInt).Value = featureTrack.FeatureId
                    .Add("@FeatureWeek", SqlDbType.SmallInt).Value = featureTrack.FeatureWeek
                    .Add("@FeatureCount", SqlDbType.SmallInt).Value = featureTrack.FeatureCount
                    .Add("@CustomerName", SqlDbType.NVarChar).Value = customerName
                    ' The parameter size caps the hash at 50 bytes.
                    .Add("@DatabaseNameHash", SqlDbType.VarBinary, 50).Value = dataBaseName
                    .Add("@InstallationId", SqlDbType.Int).Value = 0
                    .Add("@SuccessfullyTransfered", SqlDbType.Bit).Direction = ParameterDirection.ReturnValue
                End With
                cm.CommandType = CommandType.StoredProcedure

                cn.Open()

                cm.ExecuteNonQuery()
                cn.Close()
                Return cm.Parameters("@SuccessfullyTransfered").Value()
            Catch ex As Exception
                GartaNia.Fundamentals.Model.Log.LogException.LogFromServer(DatabaseProvider, ex.ToString, True)
                ' Unlike Track, a transfer failure is logged and then rethrown, so the caller
                ' still sees it.
                Throw
            Finally
                If cn.State = ConnectionState.Open Then cn.Close()
            End Try
        End Function

        Public Overrides Function TransferFeatureTrack(featureTrack As Model.FeatureTrack.FeatureTrack, installationId as integer) As Boolean

            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New SqlCommand("Feature_Track_Transfer", cn)

            Try
                With cm.Parameters
                    .Add("@Feature", SqlDbType.SmallInt).Value = featureTrack.FeatureId
                    .Add("@FeatureWeek", SqlDbType.SmallInt).Value = featureTrack.FeatureWeek
                    .Add("@FeatureCount", SqlDbType.SmallInt).Value = featureTrack.FeatureCount
                    .Add("@CustomerName", SqlDbType.NVarChar).Value = string.Empty
                    ' DBNull rather than Nothing is needed for the parameter to go out as SQL
                    ' NULL.
                    .Add("@DatabaseNameHash", SqlDbType.VarBinary, 50).Value = DBNull.value
                    ' Here the installation id identifies the source in place of the customer name
                    ' and hash.
                    .Add("@InstallationId", SqlDbType.Int).Value = installationId
                    .Add("@SuccessfullyTransfered", SqlDbType.Bit).Direction = ParameterDirection.ReturnValue
                End With
                cm.CommandType = CommandType.StoredProcedure

                cn.Open()

                cm.ExecuteNonQuery()
                cn.Close()
                Return cm.Parameters("@SuccessfullyTransfered").Value()
            Catch ex As Exception
                GartaNia.Fundamentals.Model.Log.LogException.LogFromServer(DatabaseProvider, ex.ToString, True)
                Throw
            Finally
                If cn.State = ConnectionState.Open Then cn.Close()
            End Try
        End Function

        ''' <summary>
        ''' Takes no parameters; as in Track, a failure is logged and swallowed.
        ''' </summary>
        Public Overrides Sub DeletePreviousWeeks()
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New SqlCommand("Feature_DeletePreviousWeeks", cn)

            Try

                cm.CommandType = CommandType.StoredProcedure

                cn.Open()

                cm.ExecuteNonQuery()
                cn.Close()
            Catch ex As Exception
                GartaNia.Fundamentals.Model.Log.LogException.LogFromServer(DatabaseProvider, ex.ToString, True)
            Finally
                If cn.State = ConnectionState.Open Then cn.Close()
            End Try
        End Sub

        Public Overrides Function LoadPreviousWeeks() As GartaNiaObjectList(Of Model.FeatureTrack.FeatureTrack)
            Dim dr As FeatureTrackLoad = Nothing
            Dim returnVar = New GartaNiaObjectList(Of Model.FeatureTrack.FeatureTrack)
            Try
                ' The reader comes from FeatureTrackLoadPreviousWeeks_DR and each row is copied by
                ' FillProperties.
                dr = New FeatureTrackLoad(FeatureTrackLoadPreviousWeeks_DR)
                While dr.Read()
                    Dim dataObject = New Model.FeatureTrack.FeatureTrack(DatabaseProvider)
                    FillProperties(dataObject, dr)
                    returnVar.Add(dataObject)
                End While
            Catch ex As Exception
                GartaNia.Fundamentals.Model.Log.LogException.LogFromServer(DatabaseProvider, ex.ToString, True)
            Finally
                ' Closing the wrapper is what releases the connection, because the reader was
                ' opened with CommandBehavior.CloseConnection.
                If dr IsNot Nothing Then dr.Close()
            End Try

            Return returnVar
        End Function

        Private Function FeatureTrackLoadPreviousWeeks_DR() As SqlDataReader

            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New SqlCommand("Feature_GetPreviousWeeks", cn)
            cm.CommandType = CommandType.StoredProcedure

            cn.Open()

            ' CloseConnection hands the connection's lifetime to the reader, which
            ' LoadPreviousWeeks closes in its Finally block.
            Return cm.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Copies the three columns of the current row; it must be called between a successful Read
        ''' and the next one.
        ''' </summary>
        Private Sub FillProperties(objectData As Model.FeatureTrack.FeatureTrack, dr As FeatureTrackLoad)
            objectData.FeatureId = dr.FeatureId
            objectData.FeatureWeek = dr.FeatureWeek
            objectData.FeatureCount = dr.FeatureCount
        End Sub

        ''' <summary>
        ''' Wraps the Feature_GetPreviousWeeks reader and exposes its three columns as typed
        ''' properties read by position.
        ''' </summary>
        Private Class FeatureTrackLoad
            Inherits Provider.StoredProcedureWrapperBase

            Private _FeatureWeek As Integer
            Private _FeatureCount As Integer
            Private _FeatureId As Integer

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Finds each column's position by name, which the properties pass to GetInteger.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _FeatureWeek = SQLDataReader.GetOrdinal("FeatureWeek")
                ' The column named Feature feeds the FeatureId property.
                _FeatureId = SQLDataReader.GetOrdinal("Feature")
                _FeatureCount = SQLDataReader.GetOrdinal("FeatureCount")
            End Sub

            Public ReadOnly Property FeatureWeek() As Integer
                Get
                    Return GetInteger(_FeatureWeek)
                End Get
            End Property

            Public ReadOnly Property FeatureCount() As Integer
                Get
                    Return GetInteger(_FeatureCount)
                End Get
            End Property

            Public ReadOnly Property FeatureId() As Model.Feature.FeatureEnum
                Get
                    ' The integer converts implicitly to FeatureEnum; a value with no matching
                    ' enum member still converts unchanged.
                    Return GetInteger(_FeatureId)
                End Get
            End Property
        End Class
    End Class
End Namespace
