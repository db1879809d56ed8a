' Reads the version history of one installation from SQL Server and returns it as
' InstallationHistory objects. LoadByInstallationId gets an open reader from its _DR function and
' wraps it in a nested column-mapping class. It then copies each row through FillProperties and
' closes the reader, which also closes the connection.
Imports SqlClient = Microsoft.Data.SqlClient

Namespace Model.Providers.Database
    Public Class InstallationHistory
        Inherits GartaNia.Fundamentals.Model.Providers.InstallationHistory

        Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Private ReadOnly Property DatabaseProvider As Database.Provider
            Get
                Return Me.Provider
            End Get
        End Property


#Region " LoadByInstallationId"

        ''' <summary>
        ''' Returns one entry per row of InstallationHistory_LoadByInstallationId in result order,
        ''' and an empty list when there are none; dr stays Nothing if the _DR call throws, hence
        ''' the null-conditional Close.
        ''' </summary>
        Public Overrides Function LoadByInstallationId(installationId As Integer) As GartaNiaObjectList(Of Model.LicenseManager.InstallationHistory)

            Dim objects As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.LicenseManager.InstallationHistory) = New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.LicenseManager.InstallationHistory)

            Dim dr As InstallationHistoryLoadByInstallationId

            Try

                dr = New InstallationHistoryLoadByInstallationId(InstallationHistoryLoadByInstallationId_DR(installationId))

                While dr.Read()

                    Dim ObjectData As GartaNia.Fundamentals.Model.LicenseManager.InstallationHistory = New GartaNia.Fundamentals.Model.LicenseManager.InstallationHistory(DatabaseProvider)
                    FillProperties(ObjectData, dr)

                    objects.Add(ObjectData)

                End While

            Finally

                dr?.Close()

            End Try

            Return objects

        End Function


        ''' <summary>
        ''' Copies the three mapped columns; the history object receives no other values from this
        ''' reader.
        ''' </summary>
        Private Sub FillProperties(ObjectData As GartaNia.Fundamentals.Model.LicenseManager.InstallationHistory, dr As InstallationHistoryLoadByInstallationId)

            ObjectData.InstallationId = dr.InstallationId
            ObjectData.Version = dr.Version
            ObjectData.UpdateDate = dr.UpdateDate

        End Sub

#Region " Dataaccess"

        Private Function InstallationHistoryLoadByInstallationId_DR(installationId As Integer) As SqlClient.SqlDataReader

            Dim cn As SqlClient.SqlConnection = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)

            Dim cm As SqlClient.SqlCommand = New SqlClient.SqlCommand("InstallationHistory_LoadByInstallationId", cn)

            cm.Parameters.Add("@InstallationId", SqlDbType.Int).Value = installationId

            cm.CommandType = CommandType.StoredProcedure

            ' Open sits inside the Try here, so a failed open or execute disposes both the command
            ' and the connection before rethrowing; on success the reader owns the connection
            ' through CommandBehavior.CloseConnection.
            Try

                cn.Open()

                Return cm.ExecuteReader(CommandBehavior.CloseConnection)

            Catch

                cm.Dispose()
                cn.Dispose()
                Throw

            End Try

        End Function


        ''' <summary>
        ''' Resolves the InstallationId, Version and UpdateDate columns by name once, so their order
        ''' in the result does not matter; the getters read the current row through those indexes.
        ''' </summary>
        Private Class InstallationHistoryLoadByInstallationId
            Inherits Database.Provider.StoredProcedureWrapperBase

            Sub New(dataReader As SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Column ordinals, which stay 0 until GetOrdinal has run.
            ''' </summary>
            Private _InstallationId As Integer
            Private _Version As Integer
            Private _UpdateDate As Integer


            Protected Overrides Sub GetOrdinal()

                _InstallationId = GartaNiaDB.SQLDataReader.GetOrdinal("InstallationId")
                _Version = GartaNiaDB.SQLDataReader.GetOrdinal("Version")
                _UpdateDate = GartaNiaDB.SQLDataReader.GetOrdinal("UpdateDate")

            End Sub


            Public ReadOnly Property InstallationId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_InstallationId)
                End Get
            End Property

            Public ReadOnly Property Version As String
                Get
                    Return GartaNiaDB.GetString(_Version)
                End Get
            End Property

            Public ReadOnly Property UpdateDate As Date
                Get
                    Return GartaNiaDB.GetDateTime(_UpdateDate)
                End Get
            End Property

        End Class

#End Region ' Dataaccess

#End Region ' LoadByInstallationId


    End Class

End Namespace
