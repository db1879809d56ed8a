' Loads the customer rows linked to one report from the ReportCustomer_LoadByReportId stored
' procedure and turns each row into a Reporting.ReportCustomer. LoadByReportId asks
' ReportCustomerLoadByReportId_DR for an open SqlDataReader. It wraps that reader in the nested
' ReportCustomerLoadByReportId class, which reads columns by cached position, and copies each row
' through FillProperties. The reader owns its connection through CommandBehavior.CloseConnection,
' so the wrapper's Close in LoadByReportId is what releases the connection once reading ends or
' fails.
Namespace Model.Providers.Database

                Public Class ReportCustomer
                    Inherits Providers.ReportCustomer

                    ''' <summary>
                    ''' Casts the base Provider to the database provider, which every query here
                    ''' needs for its ConnectionString. CType throws InvalidCastException if this
                    ''' instance was built with any other provider type.
                    ''' </summary>
                    Private ReadOnly Property DatabaseProvider() As Model.Providers.Database.Provider
                        Get
                            Return CType(Provider, Model.Providers.Database.Provider)
                        End Get
                    End Property

                    Public Sub New(ByVal provider As GartaNia.Fundamentals.Model.Provider)
                        MyBase.New(provider)
                    End Sub

                    Public Overrides Function LoadByReportId(reportId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.LicenseManager.Reporting.ReportCustomer)
                        Dim returnObjectList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.LicenseManager.Reporting.ReportCustomer)
                        ' Stays Nothing until the wrapper is built. If opening the connection or
                        ' running the procedure throws, the Finally block has no reader to close
                        ' and skips it.
                        Dim dr As ReportCustomerLoadByReportId

                        Try
                            dr = New ReportCustomerLoadByReportId(ReportCustomerLoadByReportId_DR(reportId))

                            ' Each Read moves to the next row. A report with no linked customers
                            ' gives an empty list, never Nothing.
                            While dr.Read
                                Dim objectData As New GartaNia.Fundamentals.Model.LicenseManager.Reporting.ReportCustomer(DatabaseProvider)
                                FillProperties(objectData, dr)
                                returnObjectList.Add(objectData)
                            End While
                        Finally
                            ' The wrapper holds the only reference to the reader, and through
                            ' CloseConnection to its connection, so this Close is the one release
                            ' path after a successful open.
                            If dr IsNot Nothing Then
                                dr.Close()
                            End If
                        End Try

                        Return returnObjectList
                    End Function

                    Private Sub FillProperties(ByVal ObjectData As Model.LicenseManager.Reporting.ReportCustomer, ByVal dr As ReportCustomerLoadByReportId)
                        ObjectData.ReportCustomerId = dr.ReportCustomerId
                        ObjectData.ReportId = dr.ReportId
                        ObjectData.CustomerId = dr.CustomerId
                    End Sub

                    Private Function ReportCustomerLoadByReportId_DR(ByVal reportId As Integer) As Microsoft.Data.SqlClient.SqlDataReader
                        Dim sqlConnection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
                        Dim sqlCommand As New Microsoft.Data.SqlClient.SqlCommand("ReportCustomer_LoadByReportId", sqlConnection)
                        sqlCommand.CommandType = CommandType.StoredProcedure
                        sqlCommand.Parameters.AddWithValue("@ReportId", reportId)

                        Try
                            sqlConnection.Open()

                            ' The connection's lifetime passes to the reader here. The caller must
                            ' close the returned reader, or the connection stays open.
                            Return sqlCommand.ExecuteReader(CommandBehavior.CloseConnection)
                        Catch
                            sqlConnection.Dispose()
                            Throw
                        End Try
                    End Function

                    Private Class ReportCustomerLoadByReportId
                        Inherits GartaNia.Fundamentals.Model.Providers.Database.Provider.StoredProcedureWrapperBase

                        Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
                            MyBase.New(dataReader)
                        End Sub

                        ''' <summary>
                        ''' Looks up each column's position by name once, so the getters below read
                        ''' by index. A missing column makes GetOrdinal throw
                        ''' IndexOutOfRangeException, and the order of columns in the result set
                        ''' does not matter.
                        ''' </summary>
                        Protected Overrides Sub GetOrdinal()
                            _ReportCustomerId = SQLDataReader.GetOrdinal("ReportCustomerId")
                            _CustomerId = SQLDataReader.GetOrdinal("CustomerId")
                            _ReportId = SQLDataReader.GetOrdinal("ReportId")
                        End Sub

                        ''' <summary>
                        ''' These fields hold column ordinals, not row values. Each getter reads its
                        ''' value from whichever row the reader is currently on.
                        ''' </summary>
                        Private _ReportCustomerId As Integer
                        Private _CustomerId As Integer
                        Private _ReportId As Integer
                        '$GetProperties
                        Public ReadOnly Property ReportCustomerId() As Integer
                            Get
                                Return GetInteger(_ReportCustomerId)
                            End Get
                        End Property
                        Public ReadOnly Property CustomerId() As Integer
                            Get
                                Return GetInteger(_CustomerId)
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
