' Asks the provider to prioritize indexing of one record by sending its table and record ids with
' the dtSearchPrioritizeIndex job.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Providers 
Imports GartaNia.Fundamentals.Model
Namespace Model.Providers.WebService
Public Class dtSearchHelper
    Inherits GartaNia.Fundamentals.Model.Providers.dtSearchHelper

    Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

    Private ReadOnly Property WebServiceProvider As Provider
        Get
            Return Provider
        End Get
    End Property


    Public Overrides Sub IndexPrioritize(ByVal recordId As Integer, ByVal tableId As TableId)
        Dim req As New Provider.Request
        ' tableId is sent as its Integer value. The reply is not read, so the method returns no
        ' result.
        req.Parameters.Add("tableId", CInt(tableId))
        req.Parameters.Add("recordId", recordId)

        WebServiceProvider.Execute(Job.dtSearchPrioritizeIndex, req)
    End Sub
End Class
End Namespace
