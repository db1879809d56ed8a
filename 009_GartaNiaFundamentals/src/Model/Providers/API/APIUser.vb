' Abstract data-access contract for APIUser records, each identified by a user id together with an
' application id. XML parsing is done here by handing each element and this provider to the model
' type's shared FromXml, while saving, deleting and loading are left to concrete subclasses.
Imports GartaNia.Fundamentals.Model.API
Imports System.Xml

Namespace Model.Providers.API

    Public MustInherit Class APIUser
        Inherits ProviderBase(Of GartaNia.Fundamentals.Model.API.APIUser)

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(ByVal currentElement As XmlElement) As GartaNia.Fundamentals.Model.API.APIUser
            Return GartaNia.Fundamentals.Model.API.APIUser.FromXml(Me.Provider, currentElement)
        End Function

        Public MustOverride Sub Save(ByVal apiUser As GartaNia.Fundamentals.Model.API.APIUser)
        ''' <summary>
        ''' Delete needs both ids, as LoadByIdUserIdandApplicationId does, so a user id alone does
        ''' not pick out a record.
        ''' </summary>
        Public MustOverride Sub Delete(ByVal userId As Integer, ByVal applicationId As Integer)

        Public MustOverride Function LoadByIdUserIdandApplicationId(ByVal userId As Integer, ByVal applicationId As Integer) As GartaNia.Fundamentals.Model.API.APIUser
        Public MustOverride Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.API.APIUser)

    End Class

End Namespace
