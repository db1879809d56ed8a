' Records which appointment entry, identified by the EntryId string, belongs to a given table,
' record, form field and user. TableId, RecordId, FormFieldId, UserId and
' AppointmentCreateLocation form the key that Load passes to Provider.OutlookAppointment. Save and
' Delete hand the whole object to the same provider, and ToXml/FromXml carry all seven properties
' as XML attributes.
Imports GartaNia.Fundamentals.Enums
Imports System.Xml
Imports GartaNia.Fundamentals.Interfaces

Namespace Model
Public Class OutlookAppointment
    Inherits GartaNiaObject
    ''' <summary>
    ''' A public constant that no member of this class reads.
    ''' </summary>
    Public Const CONST_EXCHANGEENTRYIDDELIMITER As String = "{/|\}"

    Public Property RecordId As Integer
    Public Property TableId As Enums.TableId
    Public Property FormFieldId As Integer
    Public Property UserId As Integer
    Public Property EntryId As String
    ''' <summary>
    ''' Defaults to Unknown, which FromXml also leaves in place when the attribute is absent.
    ''' </summary>
    Public Property AppointmentCreateLocation As Enums.AppointmentCreateLocation = [Enums].AppointmentCreateLocation.Unknown
    Public Property AttendeeUserId As String

    ''' <summary>
    ''' The constructor is Friend; code outside the assembly uses Create, which also rejects a
    ''' Nothing provider.
    ''' </summary>
    Friend Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

    Public Shared Function Create(ByVal provider As Provider) As OutlookAppointment
        If provider Is Nothing Then
            Throw New ArgumentNullException(NameOf(provider))
        End If

        Return New OutlookAppointment(provider)
    End Function

    Public Overrides Function ToXml(ByVal parentElement As XmlElement) As XmlElement
        Dim currentElement = MyBase.ToXml(parentElement)
        ' Enums are written as integers and cast back in FromXml, so the numeric values of TableId
        ' and AppointmentCreateLocation must stay stable for saved XML to load correctly.
        SetAttribute(currentElement, "tableId", CType(TableId, Integer))
        SetAttribute(currentElement, "recordId", RecordId)
        SetAttribute(currentElement, "formFieldId", FormFieldId)
        SetAttribute(currentElement, "userId", UserId)
        SetAttribute(currentElement, "entryId", EntryId)
        SetAttribute(currentElement, "appointmentCreateLocation", CType(AppointmentCreateLocation, Integer))
        SetAttribute(currentElement, "attendeeUserId", AttendeeUserId)
        Return currentElement
    End Function

    Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As XmlElement) As OutlookAppointment
        If currentElement.Name <> GetType(OutlookAppointment).Name Then Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.",
                                                                                                                  GetType(OutlookAppointment).Name,
                                                                                                                  currentElement.Name))
        Dim outlookAppointment As New OutlookAppointment(provider)

        With outlookAppointment
            .TableId = CType(SerializableObject.GetInteger(currentElement, "tableId"), TableId)
            .RecordId = SerializableObject.GetInteger(currentElement, "recordId")
            .FormFieldId = SerializableObject.GetInteger(currentElement, "formFieldId")
            .UserId = SerializableObject.GetInteger(currentElement, "userId")
            .EntryId = SerializableObject.GetString(currentElement, "entryId")
            ' appointmentCreateLocation and attendeeUserId are optional, so elements without them
            ' load with Unknown and Nothing; the other five attributes are read unconditionally.
            If currentElement.HasAttribute("appointmentCreateLocation") Then
                .AppointmentCreateLocation = CType(SerializableObject.GetInteger(currentElement, "appointmentCreateLocation"), AppointmentCreateLocation)
            End If
            If currentElement.HasAttribute("attendeeUserId") Then
                .AttendeeUserId = SerializableObject.GetString(currentElement, "attendeeUserId")
            End If
        End With

        Return outlookAppointment
    End Function

    Public Overrides Sub Reload()
        '	Reload has no meaning here.
    End Sub

    ''' <summary>
    ''' Hands the whole object to the provider without checking the key fields first.
    ''' </summary>
    Public Sub Save()
        Provider.OutlookAppointment.Save(Me)
    End Sub

    Public Sub Delete()
        Provider.OutlookAppointment.Delete(Me)
    End Sub

    ''' <summary>
    ''' All five key values go to the provider unchanged. Only the provider is checked for Nothing,
    ''' and the result is whatever the provider returns.
    ''' </summary>
    Public Shared Function Load(ByVal provider As Provider,
                                ByVal recordId As Integer,
                                ByVal tableId As [Enums].TableId,
                                ByVal formFieldId As Integer,
                                ByVal userId As Integer,
                                ByVal appointmentCreateLocation As [Enums].AppointmentCreateLocation) As OutlookAppointment
        If provider Is Nothing Then
            Throw New ArgumentNullException(NameOf(provider))
        End If

        Return provider.OutlookAppointment.Load(recordId, tableId, formFieldId, userId, appointmentCreateLocation)
    End Function

End Class
End Namespace
