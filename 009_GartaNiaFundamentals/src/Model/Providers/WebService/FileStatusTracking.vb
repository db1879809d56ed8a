' Fetches the status tracking history of one file from the web service. It sends the file id under
' the FileStatusTracking_LoadByFileId job and deserialises the XML reply into a list.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model

Namespace Model.Providers.WebService
  Public Class FileStatusTracking
    Inherits Model.Providers.FileStatusTracking

#Region " Web Service Provider "


    Public Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

    Public ReadOnly Property WebServiceProvider As Provider
      Get
        Return Provider
      End Get
    End Property

#End Region


    Public Overrides Function LoadByFileId(fileId As Integer) As GartaNiaObjectList(Of Model.FileStatusTracking)

      Dim request As New Provider.Request()
      request.Parameters.Add("fileId", fileId)

      Dim response = WebServiceProvider.Execute(Job.FileStatusTracking_LoadByFileId, request)

      ' No cache is consulted, and a null reply gives Nothing rather than an empty list.
      If response.ServerReturnedNull Then Return Nothing

      Dim fileStatusTrackingList = New GartaNiaObjectList(Of Model.FileStatusTracking)

      fileStatusTrackingList = GartaNiaObjectList(Of Model.FileStatusTracking).FromXmlString(Provider.FileStatusTracking, response.ToString())

      Return fileStatusTrackingList

    End Function

  End Class
End Namespace
