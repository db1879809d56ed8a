' Abstract store for web site subscriptions, loadable by id or by a record, table and subscription
' type, and saved or deleted by subclasses; FromXml hands parsing to the model class's shared
' FromXml. Importing the model class itself lets its nested types be named unqualified.
Imports GartaNia.Fundamentals.Model.Web
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Part
Imports GartaNia.Fundamentals.Model.Folder
Imports GartaNia.Fundamentals.Model.Providers
Imports GartaNia.Fundamentals.Model.Web.WebSiteSubscription

Namespace Model.Providers.Web

    Public MustInherit Class WebSiteSubscription
        Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Web.WebSiteSubscription)

        Public MustOverride Sub Delete(webSiteSubscriptionId As Integer)
        Public MustOverride Function LoadById(webSiteSubscriptionId As Integer) As GartaNia.Fundamentals.Model.Web.WebSiteSubscription
        Public MustOverride Function Save(webSiteSubscription As GartaNia.Fundamentals.Model.Web.WebSiteSubscription) As Integer
        ''' <summary>
        ''' The record lookup combines an Integer record id with TableId and SubscriptionType values
        ''' and returns a list.
        ''' </summary>
        Public MustOverride Function LoadByRecordId(recordId As Integer, tableId As TableId, subscriptionType As SubscriptionType) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebSiteSubscription)

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As GartaNia.Fundamentals.Model.Web.WebSiteSubscription
            Return GartaNia.Fundamentals.Model.Web.WebSiteSubscription.FromXml(Me.Provider, currentElement)
        End Function

    End Class

End Namespace
