' Reads and writes digital-post attachment records, each linking a shipment to a source document
' and a destination document, through SQL Server stored procedures on the database provider's
' connection string. Save sends one attachment's three ids to DigitalPostAttachment_Save.
' LoadByShipmentId gets a reader from DigitalPostAttachment_LoadByShipmentId_DR and wraps it in
' the nested typed class. FillProperties then copies each row into a new Attachment. Every call
' opens and closes its own connection, so no connection state is kept between calls.
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Model.DigitalPost


Namespace  Model.Providers.Database
  Public Class DigitalPostAttachment
    Inherits Providers.DigitalPostAttachment


    Public Sub New(provider As Providers.Database.Provider)
      MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Casts the inherited Provider back to the database provider whose ConnectionString every call
    ''' here uses; the constructor only accepts that type.
    ''' </summary>
    Private ReadOnly Property DatabaseProvider() As Database.Provider
      Get
        Return CType(Provider, Providers.Database.Provider)
      End Get
    End Property

    ''' <summary>
    ''' Only the three ids are written; Title, Extension and Number, which loading fills, are not
    ''' sent.
    ''' </summary>
    Public Overrides Sub Save(attachment As DigitalPost.Attachment)
      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cm As New SqlCommand("DigitalPostAttachment_Save", cn)

      Try
        With cm
          With attachment
            cm.Parameters.Add("@ShipmentId", sqlDbType.Int).Value = .ShipmentId
            cm.Parameters.Add("@SourceDocumentId", sqlDbType.Int).Value = .AttachmentSourceDocumentId
            cm.Parameters.Add("@DestinationDocumentId", sqlDbType.Int).Value = .AttachmentDestinationDocumentId
          End With

          .CommandType = CommandType.StoredProcedure

          cn.Open()

          .ExecuteNonQuery()
       End With
      Catch ex As Exception
        Throw
      Finally
        ' The connection is closed whether the procedure succeeds or throws, and the Catch above
        ' rethrows the exception unchanged.
        cn.Close()
      End Try

      Exit Sub
    End Sub

    Public Overrides Function LoadByShipmentId(shipmentId As Integer) As Model.GartaNiaObjectList(Of Model.DigitalPost.Attachment)
      Dim objectList As New Model.GartaNiaObjectList(Of Model.DigitalPost.Attachment)

      Dim dr As DigitalPostAttachment_LoadByShipmentId

      Try
        ' The reader was opened with CommandBehavior.CloseConnection, so its connection is tied to
        ' the reader rather than to this method.
        dr = New DigitalPostAttachment_LoadByShipmentId(DigitalPostAttachment_LoadByShipmentId_DR(shipmentId))

        ' Each returned row becomes one Attachment; no rows give an empty list, not Nothing.
        While dr.Read
          Dim instance As New Model.DigitalPost.Attachment(DatabaseProvider)
          FillProperties(instance, dr)
          objectList.Add(instance)
        End While
      Finally
        ' dr stays Nothing if the procedure call or the wrapper constructor throws, so Close is
        ' only attempted on a wrapper that exists.
        If dr IsNot Nothing Then
          dr.Close()
        End If
      End Try

      Return objectList
    End Function

#Region " DigitalPostAttachment_LoadByShipmentId "

    Private Function DigitalPostAttachment_LoadByShipmentId_DR(shipmentId As Integer) As SqlDataReader
      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cm As New SqlCommand("DigitalPostAttachment_LoadByShipmentId", cn)
      With cm
        .Parameters.Add("@ShipmentId", SqlDbType.Int).Value = shipmentId
        .CommandType = CommandType.StoredProcedure

        cn.Open()

        ' cn leaves scope here and the caller only receives the reader, so CloseConnection is what
        ' lets the connection close when the reader does.
        Return .ExecuteReader(CommandBehavior.CloseConnection)
      End With
    End Function

    ''' <summary>
    ''' Copies the current row, so it must only be called after Read returned True.
    ''' </summary>
    Private Sub FillProperties(objectData As Model.DigitalPost.Attachment, dr As DigitalPostAttachment_LoadByShipmentId)
      With objectData
        .ShipmentId = dr.ShipmentId
        .AttachmentSourceDocumentId = dr.SourceDocumentId
        .AttachmentDestinationDocumentId = dr.DestinationDocumentId
        .Title = dr.Title
        .Extension = dr.Extension
        .Number = dr.Number
      End With
    End Sub

    Private Class DigitalPostAttachment_LoadByShipmentId
      Inherits Providers.Database.Provider.StoredProcedureWrapperBase

      Public Sub New(dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Each field holds a column ordinal, not a value, which is why Title, Extension and Number
      ''' are Integer while their properties return String.
      ''' </summary>
      Private _ShipmentId As Integer
      Private _SourceDocumentId As Integer
      Private _DestinationDocumentId As Integer
      Private _Title As Integer
      Private _Extension As Integer
      Private _Number As Integer

      ''' <summary>
      ''' SqlDataReader.GetOrdinal throws IndexOutOfRangeException for a missing name, so renaming a
      ''' column in the procedure breaks loading.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        Me._ShipmentId = GartaNiaDB.SQLDataReader.GetOrdinal("ShipmentId")
        Me._SourceDocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("SourceDocumentId")
        Me._DestinationDocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("DestinationDocumentId")
        Me._Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
        Me._Extension = GartaNiaDB.SQLDataReader.GetOrdinal("Extension")
        Me._Number = GartaNiaDB.SQLDataReader.GetOrdinal("Number")
      End Sub

      Public ReadOnly Property ShipmentId() As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._ShipmentId)
        End Get
      End Property
      Public ReadOnly Property SourceDocumentId() As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._SourceDocumentId)
        End Get
      End Property
      Public ReadOnly Property DestinationDocumentId() As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._DestinationDocumentId)
        End Get
      End Property
      Public ReadOnly Property Title() As String
        Get
          Return GartaNiaDB.GetString(Me._Title)
        End Get
      End Property
      Public ReadOnly Property Extension() As String
        Get
          Return GartaNiaDB.GetString(Me._Extension)
        End Get
      End Property
      Public ReadOnly Property Number() As String
        Get
          Return GartaNiaDB.GetString(Me._Number)
        End Get
      End Property

    End Class

#End Region

  End Class
End Namespace
