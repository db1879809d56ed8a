' Sends contact-position operations to a web service, one Execute job per method, with each
' parameter named after its argument. LoadAll alone first checks CacheExists, and when it is true
' it answers from SharedOfflineProvider without any server call. LoadById, Save, Delete, CheckName
' and InUse always go to the server. Replies are converted from text or XML. A reply with
' ServerReturnedNull gives Nothing from the loads and 0 from Save, but True from CheckName and
' InUse.
Namespace Model.Providers.WebService
  Public Class ContactPosition
    Inherits Model.Providers.AddressBook.ContactPosition

    Public Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

    Public ReadOnly Property WebServiceProvider As Provider
      Get
        Return Me.Provider
      End Get
    End Property

    Public Overrides Sub Delete(contactPositionId As Integer)
      Dim request As New Provider.Request
      request.Parameters.Add("contactPositionId", contactPositionId)
      WebServiceProvider.Execute(Enums.Job.DeleteContactPosition, request)
    End Sub

    Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.AddressBook.ContactPosition)
      ' Whenever CacheExists is true, the cached list wins over the server and no request is
      ' built.
      If CacheExists Then
        Return SharedOfflineProvider.ContactPosition.LoadAll
      End If

      Dim request As New Provider.Request
      Dim r = WebServiceProvider.Execute(Enums.Job.LoadAllContactPosition, request)
      If r.ServerReturnedNull Then
        Return Nothing
      Else
        Dim c As New GartaNiaObjectList(Of Model.AddressBook.ContactPosition)
        Return GartaNiaObjectList(Of Model.AddressBook.ContactPosition).FromXmlString(
                      Me.Provider.ContactPosition, r.ToString())
      End If
    End Function

    Public Overrides Function LoadById(contactPositionId As Integer) As Model.AddressBook.ContactPosition
      Dim request As New Provider.Request
      request.Parameters.Add("contactPositionId", contactPositionId)
      Dim r = WebServiceProvider.Execute(Enums.Job.LoadContactPositionById, request)
      If r.ServerReturnedNull Then
        Return Nothing
      Else
        ' A single position is read from the reply's XML element rather than from its text.
        Return Model.AddressBook.ContactPosition.FromXml(Me.Provider, r.ToXmlElement())
      End If
    End Function

    Public Overrides Function Save(ByVal contactPosition As Model.AddressBook.ContactPosition) As Integer
      Dim request As New Provider.Request
      request.Parameters.Add("contactPosition", contactPosition.ToXmlString)
      Dim r = WebServiceProvider.Execute(Enums.Job.SaveContactPosition, request)
      ' Nothing converts to 0 for the Integer result; otherwise the reply text is converted to
      ' Integer and throws if it is not numeric.
      If r.ServerReturnedNull Then
        Return Nothing
      Else
        Return CType(r.ToString(), Integer)
      End If
    End Function

    Public Overrides Function CheckName(contactPositionId As Integer, position As String) As Boolean
      Dim request As New Provider.Request
      request.Parameters.Add("contactPositionId", contactPositionId)
      request.Parameters.Add("position", position)
      Dim response = WebServiceProvider.Execute(Enums.Job.CheckContactPositionPosition, request)
      ' A null reply counts as True here, unlike ContactExclusion.CheckName, which returns False.
      If response.ServerReturnedNull Then
        Return True
      Else
        Return CType(response.ToString(), Boolean)
      End If
    End Function

    Public Overrides Function InUse(contactPositionId As Integer) As Boolean
      Dim request As New Provider.Request
      request.Parameters.Add("contactPositionId", contactPositionId)
      Dim response = WebServiceProvider.Execute(Enums.Job.CheckContactPosition, request)
      ' With no server answer the position is reported as in use (True).
      If response.ServerReturnedNull Then
        Return True
      Else
        Return CType(response.ToString(), Boolean)
      End If
    End Function

  End Class
End Namespace
