' Stores and reads a user's favourite templates through three SQL Server stored procedures. Save
' and Delete each open their own connection, run a non-query and close it in a Finally block.
' LoadByUserId gets an open reader from FavouriteTemplateLoadByUserId_DR, wraps it in the nested
' FavouriteTemplateLoadByUserId class that reads TemplateId by column position, and builds one
' model object per row. The reader was opened with CommandBehavior.CloseConnection, so closing the
' wrapper is what releases that query's connection.
Imports Microsoft.Data.SqlClient
Imports System.Data.SqlDbType
Imports GartaNia.Fundamentals.Model.Favourites
Namespace Model.Providers.Database.Favourites
Public Class FavouriteTemplate
	Inherits Model.Providers.Favourites.FavouriteTemplate

    Public Sub New(ByVal provider as provider)
        MyBase.new(provider)
    End Sub

    ''' <summary>
    ''' Gives the queries below the provider whose ConnectionString they connect with.
    ''' </summary>
    Private ReadOnly Property DatabaseProvider() As provider
        Get
            Return provider
        End Get
    End Property

    Public Overrides Sub Save(FavouriteTemplate As Model.Favourites.FavouriteTemplate)
        Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim cm As New SqlCommand("FavouriteTemplate_Save", cn)

        Try
            ' All three values are sent as Int; TemplateType is written here, but LoadByUserId
            ' reads back only TemplateId.
            cm.Parameters.Add("@TemplateId", SqlDbType.Int).Value = FavouriteTemplate.TemplateId
            cm.Parameters.Add("@UserId", SqlDbType.Int).Value = FavouriteTemplate.UserId
            cm.Parameters.Add("@TemplateType", SqlDbType.Int).Value = FavouriteTemplate.TemplateType
            cm.CommandType = CommandType.StoredProcedure

            cn.Open()

            cm.ExecuteNonQuery()

        Finally
            ' Closing in Finally releases the connection even when Open or the procedure throws,
            ' and the exception still reaches the caller.
            cn.Close()
        End Try
    End Sub

    Public Overrides Sub Delete(templateId as Integer, userId as Integer)
        Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim cm As New SqlCommand("FavouriteTemplate_Delete", cn)

        Try
            cm.Parameters.Add("@TemplateId", SqlDbType.Int).Value = templateId
            cm.Parameters.Add("@UserId", SqlDbType.Int).Value = userId

            cm.CommandType = CommandType.StoredProcedure

            cn.Open()

            cm.ExecuteNonQuery()

        Finally
            cn.Close()
        End Try
    End Sub

    Public Overrides Function LoadByUserId(userId As Integer) As GartaNiaObjectList(Of Model.Favourites.FavouriteTemplate)
        Dim returnVar = New GartaNiaObjectList(Of Model.Favourites.FavouriteTemplate)

        ' Starts as Nothing so the Finally block can tell whether a reader was ever created, for
        ' example when opening the connection fails.
        Dim dr As FavouriteTemplateLoadByUserId = Nothing
        Try
            dr = New FavouriteTemplateLoadByUserId(FavouriteTemplateLoadByUserId_DR(userId))
            While dr.Read()
                Dim dataObject as Model.Favourites.FavouriteTemplate = new Model.Favourites.FavouriteTemplate(DatabaseProvider)
                dataObject.TemplateId = dr.TemplateId
                ' UserId comes from the argument rather than the row, because only the TemplateId
                ' column is read from the result.
                dataObject.UserId = userId
                returnVar.Add(dataObject)
            End While
        Finally
            ' The connection opened in FavouriteTemplateLoadByUserId_DR has no other Close, so it
            ' is released through this reader, which was opened with
            ' CommandBehavior.CloseConnection.
            If dr IsNot Nothing Then dr.Close()
        End Try

        Return returnVar
    End Function

    Private Class FavouriteTemplateLoadByUserId
        Inherits Provider.StoredProcedureWrapperBase

        Private _TemplateId As Integer

        Public Sub New(ByVal dataReader As SqlDataReader)
            MyBase.New(dataReader)
        End Sub

        Protected Overrides Sub GetOrdinal()
            ' Finds the TemplateId column's position, which the TemplateId property passes to
            ' GetInteger.
            _TemplateId = SQLDataReader.GetOrdinal("TemplateId")
        End Sub

        Public ReadOnly Property TemplateId() As Integer
            Get
                Return GetInteger(_TemplateId)
            End Get
        End Property
    End Class

    Private Function FavouriteTemplateLoadByUserId_DR(userId As Integer) As SqlDataReader
        Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim cm As New SqlCommand("FavouriteTemplate_LoadByUserId", cn) With {
            .CommandType = CommandType.StoredProcedure
        }

        cm.Parameters.Add("@UserId", SqlDbType.Int).Value = userId

        cn.Open()

        ' No Close here: CloseConnection ties the connection's lifetime to the returned reader, so
        ' the caller must close the reader.
        Return cm.ExecuteReader(CommandBehavior.CloseConnection)
    End Function
End Class
End Namespace
