' Saves, deletes and loads custom images through the CustomImage_* stored procedures. Save
' converts the image to bytes with Model.Icon.Icon.ConvertImageToByteArray and writes the returned
' id back onto the object. LoadById reads the row through the CustomImage_LoadById wrapper, and
' FillProperties converts the bytes back into an image with ConvertByteArrayToImage. Each command
' opens its own connection; the load releases it by closing the reader, and the other commands
' close it in Finally.
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Model

Namespace Model.Providers.Database
  Public Class CustomImage
    Inherits Providers.CustomImage

#Region "Constructors"
    Public Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub
#End Region

    Private ReadOnly Property DatabaseProvider As Provider
      Get
        Return CType(Provider, Provider)
      End Get
    End Property

#Region "Delete"
    Public Overrides Sub Delete(customImageId As Integer)

      Dim connection As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
      Dim command As SqlCommand = New SqlCommand("CustomImage_Delete", connection)
      command.Parameters.Add("@CustomImageId", SqlDbType.Int).Value = customImageId

      command.CommandType = CommandType.StoredProcedure

      ' Open sits outside the Try, so if it fails there is no connection to close.
      connection.Open()
      Try
        command.ExecuteNonQuery()
      Finally
        connection.Close()
      End Try

    End Sub
#End Region

#Region "Save"
    Public Overrides Function Save(customImage As Model.CustomImage) As Integer
      Dim connection As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
      Dim command As SqlCommand = New SqlCommand("CustomImage_Save", connection)

      With command.Parameters
        .Add("@CustomImageId", SqlDbType.Int).Value = customImage.CustomImageId
        ' A missing image is stored as an empty byte array rather than DBNull.
        If customImage.Image IsNot Nothing Then
          .Add("@Image", SqlDbType.Image).Value = Model.Icon.Icon.ConvertImageToByteArray(customImage.Image)
        Else
          .Add("@Image", SqlDbType.Image).Value = New Byte() {}
        End If

        'dit mag beslist niet vergeten worden
        .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
      End With

      command.CommandType = CommandType.StoredProcedure


      connection.Open()
      Try
        command.ExecuteNonQuery()
      Finally
        connection.Close()
      End Try

      ' The procedure's RETURN value becomes the object's id, so a newly saved image takes the id
      ' the procedure assigned, and the same number is returned.
      customImage.CustomImageId = CType(command.Parameters("@ReturnId").Value, Integer)
      connection.Dispose()

      Return customImage.CustomImageId
    End Function
#End Region

#Region "LoadById"

    ''' <summary>
    ''' Returns Nothing when no row matches. The object is built through Create, with the provider
    ''' cast to the model's Provider type.
    ''' </summary>
    Public Overrides Function LoadById(customImageId As Integer) As Model.CustomImage
      Dim odata As GartaNia.Fundamentals.Model.CustomImage = Nothing
      Dim dr As CustomImage_LoadById = Nothing
      Try
        dr = New CustomImage_LoadById(CustomImage_LoadById_DR(customImageId))
        If dr.Read = True Then
          odata = GartaNia.Fundamentals.Model.CustomImage.Create(CType(DatabaseProvider, GartaNia.Fundamentals.Model.Provider))

          FillProperties(odata, dr)
        End If
      Finally
        If dr IsNot Nothing Then
          dr.Close()
        End If
      End Try

      Return odata
    End Function

    ''' <summary>
    ''' Reader wrapper for CustomImage_LoadById: GetOrdinal stores the positions of CustomImageId
    ''' and Image, and the getters read the current row at those positions.
    ''' </summary>
    Private Class CustomImage_LoadById
      Inherits Provider.StoredProcedureWrapperBase

      Public Sub New(ByVal dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      Protected Overrides Sub GetOrdinal()
        _CustomImageId = GartaNiaDB.SQLDataReader.GetOrdinal("CustomImageId")
        _Image = GartaNiaDB.SQLDataReader.GetOrdinal("Image")
      End Sub

      Private _CustomImageId As Integer
      Public ReadOnly Property CustomImageId As Integer
        Get
          Return GartaNiaDB.GetInteger(_CustomImageId)
        End Get
      End Property

      Private _Image As Integer
      Public ReadOnly Property Image As Byte()
        Get
          Return GartaNiaDB.GetByteArray(_Image)
        End Get
      End Property

    End Class

    Private Sub FillProperties(ByVal ObjectData As Model.CustomImage, dr As CustomImage_LoadById)
      ObjectData.CustomImageId = dr.CustomImageId
      ObjectData.Image = Model.Icon.Icon.ConvertByteArrayToImage(dr.Image)
    End Sub

    Private Function CustomImage_LoadById_DR(ByVal customImageId As Integer) As SqlDataReader
      Dim connection As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
      Dim command As SqlCommand = New SqlCommand("CustomImage_LoadById", connection)

      command.Parameters.Add("@CustomImageId", SqlDbType.Int).Value = customImageId

      command.CommandType = CommandType.StoredProcedure

      connection.Open()
      Try
        ' The reader is opened with CloseConnection, so dr.Close in LoadById releases the
        ' connection; if execution fails, the connection is closed here and the error is rethrown.
        Return command.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        connection.Close()
        Throw
      End Try
    End Function


#End Region
  End Class
End Namespace
