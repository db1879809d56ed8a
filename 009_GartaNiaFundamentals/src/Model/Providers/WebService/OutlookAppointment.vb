' Saving, deleting and loading an appointment are all forwarded to the web service provider. Save
' and Delete send the whole appointment serialized to XML and ignore the reply. Load identifies
' the appointment by record, table, form field, user and creation location, with the two enums
' sent as integers. It rebuilds the appointment from the reply's XML element, or returns Nothing
' when the response reports ServerReturnedNull.
Imports GartaNia.Fundamentals.Enums
Namespace Model.Providers.WebService
Public NotInheritable Class OutlookAppointment
    Inherits Model.Providers.OutlookAppointment

    Public Sub New(provider As WebService.Provider)
        MyBase.New(provider)
    End Sub

    Public ReadOnly Property WebServiceProvider As Provider
        Get
            Return DirectCast(Me.Provider, Provider)
        End Get
    End Property
    Public Overrides Sub Save(outlookAppointment As Model.OutlookAppointment)
        Dim request As New Provider.Request
        ' The full appointment goes as XML rather than as an id, so the server gets every field in
        ' one parameter.
        request.Parameters.Add("outlookAppointment", outlookAppointment.ToXmlString())
        WebServiceProvider.Execute(Job.SaveOutlookAppointment, request)
    End Sub
    Public Overrides Sub Delete(outlookAppointment As Model.OutlookAppointment)
        Dim request As New Provider.Request
        request.Parameters.Add("outlookAppointment", outlookAppointment.ToXmlString())
        WebServiceProvider.Execute(Job.DeleteOutlookAppointment, request)
    End Sub
    ''' <summary>
    ''' All five values are sent together as the lookup key. A change to any one of them asks the
    ''' server for a different appointment.
    ''' </summary>
    Public Overrides Function Load(ByVal recordId As Integer, _
                                   ByVal tableId As TableId, _
                                   ByVal formFieldId As Integer, _
                                   ByVal userId As Integer, _
                                   ByVal appointmentCreateLocation As AppointmentCreateLocation) As Model.OutlookAppointment
        Dim request As New Provider.Request
        request.Parameters.Add("recordId", recordId)
        request.Parameters.Add("tableId", CInt(tableId))
        request.Parameters.Add("formFieldId", formFieldId)
        request.Parameters.Add("userId", userId)
        request.Parameters.Add("appointmentCreateLocation", CInt(appointmentCreateLocation))

        Dim response As Provider.Response = WebServiceProvider.Execute(Job.LoadOutlookAppointment, request)
        If response.ServerReturnedNull Then Return Nothing
        Return Model.OutlookAppointment.FromXml(Me.Provider, response.ToXmlElement())
    End Function
End Class
End Namespace
