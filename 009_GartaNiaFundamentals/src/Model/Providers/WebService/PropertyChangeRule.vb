' Carries out property change rule operations by calling a remote service: each method packs its
' arguments into a Provider.Request under fixed parameter names, runs it through Execute with a
' Job value naming the operation, and turns the reply back into a value. A reply flagged
' ServerReturnedNull becomes False, Nothing or 0, depending on the return type, and Delete ignores
' the reply. List and single-rule replies are rebuilt from XML with the provider passed in, so
' loaded rules stay bound to it.
Imports System.Runtime.CompilerServices
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Providers.WebService
Public Class PropertyChangeRule
    Inherits Providers.PropertyChangeRule.PropertyChangeRule
    Sub New(provider As Provider)
        MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Narrows the inherited Provider to the web service Provider so that Execute can be called;
    ''' the cast throws InvalidCastException if the object was built with a different provider type.
    ''' </summary>
    Private ReadOnly Property WebServiceProvider As Provider
        Get
            Return CType(Me.Provider, Provider)
        End Get
    End Property

    Public Overrides Function CheckName(propertyChangeRuleId As Integer, name As String) As Boolean
        Dim request As New Provider.Request
        request.Parameters.Add("propertyChangeRuleId", propertyChangeRuleId)
        request.Parameters.Add("name", name)

        Dim response As Provider.Response = WebServiceProvider.Execute(Job.PropertyChangePropertyChangeRuleCheckName, request)

        If response.ServerReturnedNull Then
            Return False
        End If

        ' The reply text is converted by VB rules, so "True" gives True, and text that is not a
        ' Boolean raises InvalidCastException.
        Return CType(response.ToString(), Boolean)
    End Function

    Public Overrides Sub Delete(propertyChangeRuleId As Integer)
        Dim request As New Provider.Request
        request.Parameters.Add("propertyChangeRuleId", propertyChangeRuleId)
        WebServiceProvider.Execute(Job.DeletePropertyChangeRule, request)
    End Sub

    Public Overrides Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.PropertyChangeRule.PropertyChangeRule)
        Dim request As New Provider.Request
        Dim response As Provider.Response = WebServiceProvider.Execute(Job.LoadAllPropertyChangeRule, request)

        If response.ServerReturnedNull Then
            Return Nothing
        End If
        Return GartaNiaObjectList(Of GartaNia.Fundamentals.Model.PropertyChangeRule.PropertyChangeRule).FromXmlString(Me.Provider.PropertyChangeRule, response.ToString())
    End Function

    Public Overrides Function LoadEnabled() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.PropertyChangeRule.PropertyChangeRule)
        Dim request As New Provider.Request
        Dim response As Provider.Response = WebServiceProvider.Execute(Job.LoadEnabledPropertyChangeRule, request)

        If response.ServerReturnedNull Then
            Return Nothing
        End If
        Return GartaNiaObjectList(Of GartaNia.Fundamentals.Model.PropertyChangeRule.PropertyChangeRule).FromXmlString(Me.Provider.PropertyChangeRule, response.ToString())
    End Function

    Public Overrides Function LoadById(propertyChangeRuleId As Integer) As GartaNia.Fundamentals.Model.PropertyChangeRule.PropertyChangeRule
        Dim request As New Provider.Request
        request.Parameters.Add("propertyChangeRuleId", propertyChangeRuleId)

        Dim response As Provider.Response = WebServiceProvider.Execute(Job.LoadPropertyChangeRuleById, request)
        If response.ServerReturnedNull Then
            Return Nothing
        End If

        ' Unlike the list loaders, the single rule is read from the reply as an XML element rather
        ' than as a string.
        Return GartaNia.Fundamentals.Model.PropertyChangeRule.PropertyChangeRule.FromXml(Me.Provider, response.ToXmlElement())
    End Function

    Public Overrides Function Save(propertyChangeRule As GartaNia.Fundamentals.Model.PropertyChangeRule.PropertyChangeRule) As Integer
        Dim request As New Provider.Request
        request.Parameters.Add("propertyChangeRule", propertyChangeRule.ToXmlString)

        Dim response As Provider.Response = WebServiceProvider.Execute(Job.Save_PropertyChangeRule, request)
        If response.ServerReturnedNull Then
            Return 0
        End If

        ' The reply text is converted to Integer, so a reply of "42" returns 42.
        Return CType(response.ToString(), Integer)
    End Function

End Class
End Namespace
