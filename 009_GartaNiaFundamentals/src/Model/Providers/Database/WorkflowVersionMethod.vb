' Stores and reads workflow version methods through SQL Server stored procedures, using the
' connection string of the owning database provider. Delete and Save each open their own
' short-lived connection and run one procedure, and Save writes the procedure's return value back
' into the object as its id. LoadByWorkflowVersionId gets an open data reader from the private
' wrapper function and wraps it in the nested reader class that resolves column positions. It then
' copies each row into a new model object through FillProperties. The reader owns the connection,
' so closing the wrapper is what releases it.
Imports Microsoft.Data
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Providers
Imports GartaNia.Fundamentals.Model.Providers.Offline
Imports GartaNia.Fundamentals.Model.Workflow

Namespace Model.Providers.Database

    Public Class WorkflowVersionMethod
        Inherits Fundamentals.Model.Providers.WorkflowVersionMethod

#Region "Constructors"

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

#End Region

#Region "Database Provider-Specific Properties"

        ''' <summary>
        ''' Typed view of the inherited Provider, so every connection string here comes from the
        ''' database provider this instance was built with.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider As Provider
            Get
                Return Provider
            End Get
        End Property

#End Region

#Region "Methods"

        Public Overrides Sub Delete(ByVal workflowVersionMethodId As Integer)
            Dim cn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New SqlClient.SqlCommand("WorkflowVersionMethod_Delete", cn)
            cm.Parameters.Add("@WorkflowVersionMethodId", SqlDbType.Int).Value = workflowVersionMethodId
            cm.CommandType = CommandType.StoredProcedure
            ' Closing in Finally frees the connection even when the procedure raises an error; the
            ' error still reaches the caller.
            Try
                cn.Open()
                cm.ExecuteNonQuery()
            Finally
                cn.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Returns an empty list, not Nothing, when the version has no methods; each row becomes
        ''' its own new object created against this provider.
        ''' </summary>
        Public Overrides Function LoadByWorkflowVersionId(ByVal workflowVersionId As Integer) As GartaNiaObjectList(Of Fundamentals.Model.Workflow.WorkflowVersionMethod)
            Dim result As New GartaNiaObjectList(Of Fundamentals.Model.Workflow.WorkflowVersionMethod)
            Dim value As WorkflowVersionMethodLoadByWorkflowVersionId = Nothing

            Try
                ' If opening the reader fails, value stays Nothing and the Finally block skips
                ' Close; the helper has already closed its connection in that case.
                value = New WorkflowVersionMethodLoadByWorkflowVersionId(WorkflowVersionMethodLoadByWorkflowVersionId_DR(workflowVersionId))

                Do While value.Read
                    Dim workflowVersionMethod As Fundamentals.Model.Workflow.WorkflowVersionMethod = Fundamentals.Model.Workflow.WorkflowVersionMethod.Create(DatabaseProvider)

                    FillProperties(workflowVersionMethod, value)
                    result.Add(workflowVersionMethod)
                Loop
            Finally
                ' Closing the wrapper ends the reader, and because the reader was opened with
                ' CloseConnection this also closes the database connection.
                If value IsNot Nothing Then
                    value.Close()
                End If
            End Try

            Return result
        End Function

        Public Overrides Function Save(ByVal workflowVersionMethod As Fundamentals.Model.Workflow.WorkflowVersionMethod) As Integer
            Dim cn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New SqlClient.SqlCommand("WorkflowVersionMethod_Save", cn)
            With cm.Parameters
                .Add("@WorkflowVersionMethodId", SqlDbType.Int).Value = workflowVersionMethod.WorkflowVersionMethodId
                .Add("@WorkflowVersionId", SqlDbType.Int).Value = workflowVersionMethod.WorkflowVersionId
                .Add("@MethodName", SqlDbType.NVarChar, 200).Value = workflowVersionMethod.MethodName
                .Add("@Body", SqlDbType.NVarChar).Value = workflowVersionMethod.Body
                ' The ReturnValue direction picks up the integer the procedure RETURNs, which is
                ' taken as the saved row's id.
                .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            End With
            cm.CommandType = CommandType.StoredProcedure
            Try
                cn.Open()
                cm.ExecuteNonQuery()
                cn.Close()
                ' The return parameter stays readable after Close. Example: if the procedure
                ' returns 57, WorkflowVersionMethodId becomes 57 and Save returns 57, replacing
                ' whatever id the object held before.
                workflowVersionMethod.WorkflowVersionMethodId = CInt(cm.Parameters("@ReturnId").Value)
            Finally
                cn.Dispose()
            End Try

            Return workflowVersionMethod.WorkflowVersionMethodId
        End Function

#End Region

#Region "Private Methods"

        ''' <summary>
        ''' Copies the four columns of the reader's current row onto the object, so it must only run
        ''' right after Read has returned True.
        ''' </summary>
        Private Sub FillProperties(ByRef objectData As Fundamentals.Model.Workflow.WorkflowVersionMethod,
                                   ByVal dr As WorkflowVersionMethodLoadByWorkflowVersionId)
            With objectData
                .WorkflowVersionMethodId = dr.WorkflowVersionMethodId
                .WorkflowVersionId = dr.WorkflowVersionId
                .MethodName = dr.MethodName
                .Body = dr.Body
            End With
        End Sub

#Region "Stored Procedure Wrappers"

        ''' <summary>
        ''' Opens the connection here but hands it to the returned reader through CloseConnection,
        ''' so the caller must close the reader. If ExecuteReader throws, the connection is closed
        ''' before rethrowing.
        ''' </summary>
        Private Function WorkflowVersionMethodLoadByWorkflowVersionId_DR(ByVal workflowVersionId As Integer) As SqlClient.SqlDataReader
            Dim cn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New SqlClient.SqlCommand("WorkflowVersionMethod_LoadByWorkflowVersionId", cn)
            cm.Parameters.Add("@WorkflowVersionId", SqlDbType.Int).Value = workflowVersionId
            cm.CommandType = CommandType.StoredProcedure
            cn.Open()
            Try
                Return cm.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                cn.Close()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' In order to avoid multiple Ordinal search for every record from database we use ordinal searched only once.
        ''' <see cref="Provider.StoredProcedureWrapperBase.GetOrdinal" /> for more info and how to use it.
        ''' </summary>
        Private Class WorkflowVersionMethodLoadByWorkflowVersionId
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' These fields hold column positions in the result set, not row values; for example
            ''' _MethodName is the ordinal of the MethodName column.
            ''' </summary>
            Private _WorkflowVersionMethodId As Integer
            Private _WorkflowVersionId As Integer
            Private _MethodName As Integer
            Private _Body As Integer

            Public Sub New(ByVal dataReader As SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' The names must match the columns the stored procedure returns; the properties below
            ''' read the current row by the positions stored here.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _WorkflowVersionMethodId = GartaNiaDB.SQLDataReader.GetOrdinal("WorkflowVersionMethodId")
                _WorkflowVersionId = GartaNiaDB.SQLDataReader.GetOrdinal("WorkflowVersionId")
                _MethodName = GartaNiaDB.SQLDataReader.GetOrdinal("MethodName")
                _Body = GartaNiaDB.SQLDataReader.GetOrdinal("Body")
            End Sub

            ''' <summary>
            ''' Each property reads the reader's current row, so its value changes after every Read.
            ''' </summary>
            Public ReadOnly Property WorkflowVersionMethodId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WorkflowVersionMethodId)
                End Get
            End Property

            Public ReadOnly Property WorkflowVersionId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WorkflowVersionId)
                End Get
            End Property

            Public ReadOnly Property MethodName As String
                Get
                    Return GartaNiaDB.GetString(_MethodName)
                End Get
            End Property

            Public ReadOnly Property Body As String
                Get
                    Return GartaNiaDB.GetString(_Body)
                End Get
            End Property

        End Class

#End Region

#End Region

    End Class

End Namespace
