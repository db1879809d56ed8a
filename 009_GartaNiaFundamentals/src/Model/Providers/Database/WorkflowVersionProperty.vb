' Stores and reads workflow version properties through SQL Server stored procedures on the owning
' database provider's connection string. Delete and Save wrap their connection in Using blocks and
' run one procedure each, and Save copies the procedure's return value into the object's id.
' LoadByWorkflowVersionId takes an open reader from the private wrapper function and reads it
' through the nested class that caches column positions. It fills one new model object per row
' through FillProperties. The data type travels as an integer in both directions, cast to and from
' the WorkflowPropertyDataTypes enum.
Imports Microsoft.Data
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Providers
Imports GartaNia.Fundamentals.Model.Providers.Offline
Imports GartaNia.Fundamentals.Model.Workflow

Namespace Model.Providers.Database

    Public Class WorkflowVersionProperty
        Inherits Fundamentals.Model.Providers.WorkflowVersionProperty

#Region "Constructors"

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

#End Region

#Region "Database Provider-Specific Properties"

        ''' <summary>
        ''' Typed access to the inherited Provider, the source of the connection string for every
        ''' command in this class.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider As Provider
            Get
                Return Provider
            End Get
        End Property

#End Region

#Region "Methods"

        Public Overrides Sub Delete(ByVal workflowVersionPropertyId As Integer)
            ' The Using block disposes the connection even if the delete procedure throws.
            Using cn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
                Dim cm As New SqlClient.SqlCommand("WorkflowVersionProperty_Delete", cn)
                cm.Parameters.Add("@WorkflowVersionPropertyId", SqlDbType.Int).Value = workflowVersionPropertyId
                cm.CommandType = CommandType.StoredProcedure
                cn.Open()
                cm.ExecuteNonQuery()
                cn.Close()
            End Using
        End Sub

        ''' <summary>
        ''' An empty result set yields an empty list rather than Nothing.
        ''' </summary>
        Public Overrides Function LoadByWorkflowVersionId(ByVal workflowVersionId As Integer) As GartaNiaObjectList(Of Fundamentals.Model.Workflow.WorkflowVersionProperty)
            Dim result As New GartaNiaObjectList(Of Fundamentals.Model.Workflow.WorkflowVersionProperty)
            Dim value As WorkflowVersionPropertyLoadByWorkflowVersionId = Nothing

            Try
                ' The reader owns its connection, so the Close on the wrapper in the Finally block
                ' is what releases it.
                value = New WorkflowVersionPropertyLoadByWorkflowVersionId(WorkflowVersionPropertyLoadByWorkflowVersionId_DR(workflowVersionId))

                Do While value.Read
                    ' Each row gets a fresh object created against this provider, so no object is
                    ' shared between rows.
                    Dim workflowVersionProperty As Fundamentals.Model.Workflow.WorkflowVersionProperty = Fundamentals.Model.Workflow.WorkflowVersionProperty.Create(DatabaseProvider)

                    FillProperties(workflowVersionProperty, value)
                    result.Add(workflowVersionProperty)
                Loop
            Finally
                If value IsNot Nothing Then
                    value.Close()
                End If
            End Try

            Return result
        End Function

        Public Overrides Function Save(ByVal workflowVersionProperty As Fundamentals.Model.Workflow.WorkflowVersionProperty) As Integer
            Using cn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
                Dim cm As New SqlClient.SqlCommand("WorkflowVersionProperty_Save", cn)
                With cm.Parameters
                    .Add("@WorkflowVersionPropertyId", SqlDbType.Int).Value = workflowVersionProperty.WorkflowVersionPropertyId
                    .Add("@WorkflowVersionId", SqlDbType.Int).Value = workflowVersionProperty.WorkflowVersionId
                    .Add("@Name", SqlDbType.NVarChar, 200).Value = workflowVersionProperty.Name
                    ' The enum is sent as its underlying integer; FillProperties casts the stored
                    ' integer back when loading.
                    .Add("@DataType", SqlDbType.Int).Value = CInt(workflowVersionProperty.DataType)
                    ' Receives the integer the stored procedure RETURNs, used as the row's id.
                    .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                End With
                cm.CommandType = CommandType.StoredProcedure
                cn.Open()
                cm.ExecuteNonQuery()
                cn.Close()
                ' The return value is still on the parameter after Close. Example: a procedure
                ' return of 12 sets WorkflowVersionPropertyId to 12, and Save returns 12.
                workflowVersionProperty.WorkflowVersionPropertyId = CInt(cm.Parameters("@ReturnId").Value)
                cn.Dispose()
            End Using

            Return workflowVersionProperty.WorkflowVersionPropertyId
        End Function

#End Region

#Region "Private Methods"

        Private Sub FillProperties(ByRef objectData As Fundamentals.Model.Workflow.WorkflowVersionProperty,
                                   ByVal dr As WorkflowVersionPropertyLoadByWorkflowVersionId)
            With objectData
                .WorkflowVersionPropertyId = dr.WorkflowVersionPropertyId
                .WorkflowVersionId = dr.WorkflowVersionId
                .Name = dr.Name
                ' CType to an enum performs no range check, so any stored integer is carried over
                ' as is.
                .DataType = CType(dr.DataType, WorkflowPropertyDataTypes)
            End With
        End Sub

#Region "Stored Procedure Wrappers"

        ''' <summary>
        ''' The returned reader takes over the open connection through CloseConnection, so callers
        ''' must close it. If ExecuteReader throws, the connection is disposed before the exception
        ''' is rethrown.
        ''' </summary>
        Private Function WorkflowVersionPropertyLoadByWorkflowVersionId_DR(ByVal workflowVersionId As Integer) As SqlClient.SqlDataReader
            Dim cn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New SqlClient.SqlCommand("WorkflowVersionProperty_LoadByWorkflowVersionId", cn)
            cm.Parameters.Add("@WorkflowVersionId", SqlDbType.Int).Value = workflowVersionId
            cm.CommandType = CommandType.StoredProcedure
            cn.Open()
            Try
                Return cm.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                cn.Dispose()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' In order to avoid multiple Ordinal search for every record from database we use ordinal searched only once.
        ''' <see cref="Provider.StoredProcedureWrapperBase.GetOrdinal" /> for more info and how to use it.
        ''' </summary>
        Private Class WorkflowVersionPropertyLoadByWorkflowVersionId
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Column ordinals, not values: each field records where its column sits in the result
            ''' set.
            ''' </summary>
            Private _WorkflowVersionPropertyId As Integer
            Private _WorkflowVersionId As Integer
            Private _Name As Integer
            Private _DataType As Integer

            Public Sub New(ByVal dataReader As SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' The names must match the columns the stored procedure returns; the properties read
            ''' the current row by the positions set here.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _WorkflowVersionPropertyId = GartaNiaDB.SQLDataReader.GetOrdinal("WorkflowVersionPropertyId")
                _WorkflowVersionId = GartaNiaDB.SQLDataReader.GetOrdinal("WorkflowVersionId")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _DataType = GartaNiaDB.SQLDataReader.GetOrdinal("DataType")
            End Sub

            Public ReadOnly Property WorkflowVersionPropertyId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WorkflowVersionPropertyId)
                End Get
            End Property

            Public ReadOnly Property WorkflowVersionId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WorkflowVersionId)
                End Get
            End Property

            Public ReadOnly Property Name As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property

            ''' <summary>
            ''' Raw integer form of the data type; FillProperties turns it into
            ''' WorkflowPropertyDataTypes.
            ''' </summary>
            Public ReadOnly Property DataType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DataType)
                End Get
            End Property

        End Class

#End Region

#End Region

    End Class

End Namespace
