' Saves one merge log entry to SQL Server through the LogMerge_Save stored procedure, using the
' database provider's connection string and user id. The three XML payloads are cleaned before
' sending, and the procedure's RETURN value is handed back to the caller.
Namespace Model.Providers.Database
    Public Class LogMerge
        Inherits Model.Providers.Log.LogMerge

#Region " Constructors "
        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub
#End Region

#Region " Variables and Properties "
        Private ReadOnly Property DatabaseProvider() As Provider
            Get
                Return CType(Provider, Provider)
            End Get
        End Property
#End Region

#Region " Methods "
        Public Overrides Function Save(ByVal logMerge As Model.Log.LogMerge) As Integer
            Dim oDB As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim oCmd As New SqlClient.SqlCommand("LogMerge_Save", oDB)
            With oCmd.Parameters
                .Add("@LogMergeId", SqlDbType.Int).Value = logMerge.LogMergeId
                .Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
                .Add("@MergeType", SqlDbType.Int).Value = CInt(logMerge.Type)
                ' Illegal XML characters are removed first, because an Xml-typed parameter must
                ' carry well-formed XML or the server rejects the call.
                .Add("@DocumentData", SqlDbType.Xml).Value = Gartania.StringHelperFunctions.String.RemoveIllegalXMLChars(logMerge.DocumentData)
                .Add("@FileData", SqlDbType.Xml).Value = Gartania.StringHelperFunctions.String.RemoveIllegalXMLChars(logMerge.FileData)
                .Add("@Fields", SqlDbType.Xml).Value = Gartania.StringHelperFunctions.String.RemoveIllegalXMLChars(logMerge.Fields)
                .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            End With
            oCmd.CommandType = CommandType.StoredProcedure
            Try
                oDB.Open()
                oCmd.ExecuteNonQuery()
                oDB.Close()

                Return CInt(oCmd.Parameters("@ReturnId").Value)
            Finally
                ' The command and connection are disposed even if Open or the procedure fails; the
                ' return value has already been read by the time the Finally runs.
                oCmd.Dispose()
                oDB.Dispose()
            End Try
        End Function
#End Region

    End Class
End Namespace
