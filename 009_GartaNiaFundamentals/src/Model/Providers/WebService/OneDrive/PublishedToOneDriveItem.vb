' Maps OneDrive publishing records to web-service jobs. Items are saved, found and deleted by
' sending XML or key parameters through the web-service Provider, and model objects are rebuilt
' from the XML reply. Lookups by a single id or by record return Nothing when the server replies
' null, while the multi-id lookup returns an empty list instead.
Imports GartaNia.Fundamentals.Enums
Namespace Model.Providers.WebService.OneDrive

  Public Class PublishedToOneDriveItem
    Inherits GartaNia.Fundamentals.Model.Providers.OneDrive.PublishedToOneDriveItem

    Public Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Casts the inherited Provider back to the web-service Provider type that exposes Execute;
    ''' DirectCast throws if it holds any other type.
    ''' </summary>
    Private ReadOnly Property WebServiceProvider As Provider
      Get
        Return DirectCast(Me.Provider, Provider)
      End Get
    End Property

#Region "Save"
    Public Overrides Sub Save(item As GartaNia.Fundamentals.Model.OneDrive.PublishedToOneDriveItem)

      Dim request = New Provider.Request()
      request.Parameters.Add("item", item.ToXmlString())

      ' The reply is discarded, so a save reports nothing back to the caller.
      WebServiceProvider.Execute(Job.PublishedToOneDriveItemSave, request)

    End Sub
#End Region

#Region "LoadById"
    Public Overrides Function LoadById(oneDriveId As String) As GartaNia.Fundamentals.Model.OneDrive.PublishedToOneDriveItem

      Dim request = New Provider.Request()
      Dim response As Provider.Response
      request.Parameters.Add("oneDriveId", oneDriveId)
      response = WebServiceProvider.Execute(Job.PublishedToOneDriveItemLoadById, request)
      If response.ServerReturnedNull Then
        Return Nothing
      Else
        Return GartaNia.Fundamentals.Model.OneDrive.PublishedToOneDriveItem.FromXml(Me.Provider, response.ToXmlElement())
      End If

    End Function
#End Region

#Region "LoadByRecord"
    Public Overrides Function LoadByRecord(recordId As Integer, tableId As Enums.TableId) As GartaNia.Fundamentals.Model.OneDrive.PublishedToOneDriveItem
      Dim request = New Provider.Request()
      Dim response As Provider.Response
      request.Parameters.Add("recordId", recordId)
      ' The enum is sent as its underlying integer value, not its name.
      request.Parameters.Add("tableId", CInt(tableId))
      response = WebServiceProvider.Execute(Job.PublishedToOneDriveItemLoadByRecord, request)
      If response.ServerReturnedNull Then
        Return Nothing
      Else
        Return GartaNia.Fundamentals.Model.OneDrive.PublishedToOneDriveItem.FromXml(Me.Provider, response.ToXmlElement())
      End If
    End Function
#End Region

#Region "LoadByIds"
    ''' <summary>
    ''' All ids travel in one string parameter, passed unchanged; any separator format is left to
    ''' the server.
    ''' </summary>
    Public Overrides Function LoadByIds(oneDriveIds As String) As GartaNiaObjectList(Of Fundamentals.Model.OneDrive.PublishedToOneDriveItem)

      Dim request = New Provider.Request()
      Dim response As Provider.Response
      request.Parameters.Add("oneDriveIds", oneDriveIds)
      response = WebServiceProvider.Execute(Job.PublishedToOneDriveItemLoadByIds, request)
      If response.ServerReturnedNull Then
        ' Unlike the single-item lookups, a null reply produces an empty list, so callers can
        ' iterate without a null check.
        Return New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.OneDrive.PublishedToOneDriveItem)
      Else
        Return GartaNiaObjectList(Of GartaNia.Fundamentals.Model.OneDrive.PublishedToOneDriveItem).FromXml(response.ToXmlElement())
      End If

    End Function
#End Region

#Region "Delete"
    Public Overrides Sub Delete(oneDriveId As String)

      Dim request = New Provider.Request()
      request.Parameters.Add("oneDriveId", oneDriveId)
      WebServiceProvider.Execute(Job.PublishedToOneDriveItemDelete, request)

    End Sub
#End Region

  End Class

End Namespace
