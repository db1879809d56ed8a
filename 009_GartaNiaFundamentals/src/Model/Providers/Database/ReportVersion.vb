' Loads the version rows linked to one report from the ReportVersion_LoadByReportId stored
' procedure as Reporting.ReportVersion objects. LoadByReportId gets an open reader from
' ReportVersionLoadByReportId_DR and wraps it in the nested ReportVersionLoadByReportId class,
' which resolves column positions by name. It then fills one object per row through
' FillProperties. Because the reader is opened with CloseConnection, the Finally block that closes
' the wrapper is also what ends the database connection, on success and on error alike.
Namespace Model.Providers.Database

                Public Class ReportVersion
                    Inherits Providers.ReportVersion

                    ''' <summary>
                    ''' Casts the base Provider to the database provider for its ConnectionString.
                    ''' CType throws InvalidCastException if this instance was constructed with a
                    ''' different provider type.
                    ''' </summary>
                    Private ReadOnly Property DatabaseProvider() As Model.Providers.Database.Provider
                        Get
                            Return CType(Provider, Model.Providers.Database.Provider)
                        End Get
                    End Property

                    Public Sub New(ByVal provider As GartaNia.Fundamentals.Model.Provider)
                        MyBase.New(provider)
                    End Sub

                    Public Overrides Function LoadByReportId(reportId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.LicenseManager.Reporting.ReportVersion)
                        Dim returnObjectList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.LicenseManager.Reporting.ReportVersion)
                        ' Left Nothing if the reader cannot be opened, which is why the Finally
                        ' block checks it before closing.
                        Dim dr As ReportVersionLoadByReportId

                        Try
                            dr = New ReportVersionLoadByReportId(ReportVersionLoadByReportId_DR(reportId))

                            ' Reads until the result set ends. A report with no versions yields an
                            ' empty list rather than Nothing.
                            While dr.Read
                                Dim objectData As New GartaNia.Fundamentals.Model.LicenseManager.Reporting.ReportVersion(DatabaseProvider)
                                FillProperties(objectData, dr)
                                returnObjectList.Add(objectData)
                            End While
                        Finally
                            ' The wrapper is the only holder of the reader, so closing it here is
                            ' the single point where the reader and its connection are released.
                            If dr IsNot Nothing Then
                                dr.Close()
                            End If
                        End Try

                        Return returnObjectList
                    End Function

                    ''' <summary>
                    ''' Copies the three integers of the current row. It must be called only after
                    ''' Read returned True, because each getter reads the row the reader is on.
                    ''' </summary>
                    Private Sub FillProperties(ByVal ObjectData As Model.LicenseManager.Reporting.ReportVersion, ByVal dr As ReportVersionLoadByReportId)
                        ObjectData.ReportVersionId = dr.ReportVersionId
                        ObjectData.ReportId = dr.ReportId
                        ObjectData.VersionId = dr.VersionId
                    End Sub

                    ''' <summary>
                    ''' Returns an open reader. If this method returns normally, the caller owns the
                    ''' reader and, through it, the connection.
                    ''' </summary>
                    Private Function ReportVersionLoadByReportId_DR(ByVal reportId As Integer) As Microsoft.Data.SqlClient.SqlDataReader
                        Dim sqlConnection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
                        Dim sqlCommand As New Microsoft.Data.SqlClient.SqlCommand("ReportVersion_LoadByReportId", sqlConnection)
                        sqlCommand.CommandType = CommandType.StoredProcedure
                        ' AddWithValue infers the SQL type from the Integer argument, which gives
                        ' an Int parameter just as the explicit Add calls in the other providers
                        ' do.
                        sqlCommand.Parameters.AddWithValue("@ReportId", reportId)

                        Try
                            sqlConnection.Open()

                            ' CloseConnection hands the connection to the reader. Once the reader
                            ' exists, closing it is the only thing that closes it.
                            Return sqlCommand.ExecuteReader(CommandBehavior.CloseConnection)
                        Catch
                            ' Reached only when Open or ExecuteReader throws, before any reader
                            ' owns the connection, so the connection is disposed here and the
                            ' error is rethrown.
                            sqlConnection.Dispose()
                            Throw
                        End Try
                    End Function

                    Private Class ReportVersionLoadByReportId
                        Inherits GartaNia.Fundamentals.Model.Providers.Database.Provider.StoredProcedureWrapperBase

                        Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
                            MyBase.New(dataReader)
                        End Sub

                        ''' <summary>
                        ''' Resolves ordinals by name, so the order in which the procedure returns
                        ''' the three columns does not matter. A missing name makes GetOrdinal throw
                        ''' IndexOutOfRangeException.
                        ''' </summary>
                        Protected Overrides Sub GetOrdinal()
                            _ReportVersionId = SQLDataReader.GetOrdinal("ReportVersionId")
                            _VersionId = SQLDataReader.GetOrdinal("VersionId")
                            _ReportId = SQLDataReader.GetOrdinal("ReportId")
                        End Sub

                        ''' <summary>
                        ''' Column positions cached by GetOrdinal, not the values themselves. Each
                        ''' getter fetches its value from the current row.
                        ''' </summary>
                        Private _ReportVersionId As Integer
                        Private _VersionId As Integer
                        Private _ReportId As Integer
                        '$GetProperties
                        Public ReadOnly Property ReportVersionId() As Integer
                            Get
                                Return GetInteger(_ReportVersionId)
                            End Get
                        End Property
                        Public ReadOnly Property VersionId() As Integer
                            Get
                                Return GetInteger(_VersionId)
                            End Get
                        End Property
                        Public ReadOnly Property ReportId() As Integer
                            Get
                                Return GetInteger(_ReportId)
                            End Get
                        End Property
                    End Class
                End Class
End Namespace
