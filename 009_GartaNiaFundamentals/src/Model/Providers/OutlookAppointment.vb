Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Providers

    ''' <summary>
    ''' Contract for Outlook appointments that are tied to a record.
    ''' </summary>
    Public MustInherit Class OutlookAppointment
        Inherits ProviderBase(Of UserToken)

#Region " Public "

        Public MustOverride Sub Save(ByVal outlookAppointment As Model.OutlookAppointment)

        ''' <summary>
        ''' An appointment is located by record, table, form field, user and creation location
        ''' together. All five values are required.
        ''' </summary>
        Public MustOverride Function Load(ByVal recordId As Integer, ByVal tableId As TableId, ByVal formFieldId As Integer,
                        ByVal userId As Integer, ByVal appointmentCreateLocation As AppointmentCreateLocation) As Model.OutlookAppointment

        Public MustOverride Sub Delete(ByVal outlookAppointment As Model.OutlookAppointment)

#End Region

        ''' <summary>
        ''' Protected, so only derived providers can call it. Every other constructor here has no
        ''' modifier and is therefore Public in VB.
        ''' </summary>
        Protected Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

    End Class

End Namespace
