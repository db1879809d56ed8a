' Ties web-visit handling to the web-service provider without calling the service. Each override
' raises NotImplementedException with no message, so loading, saving, deleting or recording a
' visit through this provider always fails with that exception.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Providers.WebService

Namespace Model.Providers.WebService.Web

    Public Class WebVisit
        Inherits Providers.Web.WebVisit

        Public Sub New(ByVal provider As WebService.Provider)
            MyBase.New(provider)
            ' Can't use WebServiceProvider as this code will not compile
        End Sub

        ''' <summary>
        ''' Returns the inherited Provider as the web-service type; no method here uses it.
        ''' </summary>
        Public ReadOnly Property WebServiceProvider As WebService.Provider
            Get
                Return Provider
            End Get
        End Property

        Public Overrides Function LoadById(webVisitId As Integer) As Model.Web.WebVisit
            Throw New NotImplementedException
        End Function

        Public Overrides Function LoadAll() As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.Web.WebVisit)
            Throw New NotImplementedException
        End Function

        Public Overrides Sub Delete(webVisitId As Integer)
            Throw New NotImplementedException
        End Sub

        Public Overrides Function Save(webVisit As Fundamentals.Model.Web.WebVisit) As Integer
            Throw New NotImplementedException
        End Function

        ''' <summary>
        ''' Raises NotImplementedException whatever the table, record or flag passed, so no visit is
        ''' recorded.
        ''' </summary>
        Public Overrides Sub Visit(tableId As TableId, recordId As Integer, updateLastReadVersionId As Boolean)
            Throw New NotImplementedException
        End Sub

    End Class

End Namespace
