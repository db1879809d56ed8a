' Sends each runtime form rule operation to a web service as a job. Every method fills a
' Provider.Request with named parameters, passes it with an Enums.Job value to
' WebServiceProvider.Execute, and turns the Provider.Response into the return type. List loads
' parse the reply as an XML string, LoadById parses it as one XML element, and CheckName and Save
' convert the reply text with CType. A reply flagged ServerReturnedNull is never parsed and
' becomes Nothing, False or 0 instead. The class declares no fields, so apart from the inherited
' Provider each call stands alone.
Imports GartaNia.Fundamentals.Common
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model

Namespace Model.Providers.WebService
    ''' <summary>
    ''' Web service implementation for runtime form rules: linking rules to forms, loading, name
    ''' checks, saving and deleting.
    ''' </summary>
    Public Class RuntimeMFRule
        Inherits GartaNia.Fundamentals.Model.Providers.RuntimeMFRule.RuntimeMFRule

        ''' <summary>
        ''' The parameter type admits only a web service Provider, which is the type
        ''' WebServiceProvider later casts Provider to.
        ''' </summary>
        Public Sub New(ByVal provider As GartaNia.Fundamentals.Model.Providers.WebService.Provider)
            MyBase.New(provider)
        End Sub

        Private ReadOnly Property WebServiceProvider() As GartaNia.Fundamentals.Model.Providers.WebService.Provider
            Get
                ' DirectCast does no conversion, so if the inherited Provider held another type,
                ' every method here would throw InvalidCastException at Execute.
                Return DirectCast(Provider, GartaNia.Fundamentals.Model.Providers.WebService.Provider)
            End Get
        End Property

        ''' <summary>
        ''' The reply is ignored, so nothing about the outcome reaches the caller through a return
        ''' value.
        ''' </summary>
        Public Overrides Sub AddFormRelation(formId As Integer, ruleId As Integer)
            Dim request = New Provider.Request
            ' Only the two ids are sent, and DeleteFormRelation builds an identical request, so
            ' the job value alone tells adding from removing.
            request.Parameters.Add("formId", formId)
            request.Parameters.Add("ruleId", ruleId)

            WebServiceProvider.Execute(Enums.Job.RuntimeMFRule_AddFormRelation, request)
        End Sub

        ''' <summary>
        ''' Form id and rule id together identify the link to remove. The reply is ignored, as in
        ''' AddFormRelation.
        ''' </summary>
        Public Overrides Sub DeleteFormRelation(formId As Integer, ruleId As Integer)
            Dim request = New Provider.Request
            request.Parameters.Add("formId", formId)
            request.Parameters.Add("ruleId", ruleId)

            WebServiceProvider.Execute(Enums.Job.RuntimeMFRule_DeleteFormRelation, request)
        End Sub

        ''' <summary>
        ''' loadOnlyMapped is passed through unchanged. Any filtering happens on the server, not
        ''' here.
        ''' </summary>
        Public Overrides Function LoadForMapping(formId As Integer, tableId As TableId, loadOnlyMapped As Boolean) As GartaNiaObjectList(Of Model.RuntimeMFRule.RuntimeMFRule)
            Dim Request As New Provider.Request
            Request.Parameters.Add("formId", formId)
            Request.Parameters.Add("tableId", tableId)
            Request.Parameters.Add("loadOnlyMapped", loadOnlyMapped)

            Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.RuntimeMFRule_LoadForMapping, Request)

            ' ServerReturnedNull is checked before any parsing, so a null reply gives Nothing
            ' rather than reaching FromXmlString, and callers must test for Nothing as well as for
            ' an empty list.
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Dim dnList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.RuntimeMFRule.RuntimeMFRule)
                ' The list is built from the reply text with Provider.RuntimeMFRule, cast to
                ' ProviderBase(Of RuntimeMFRule), as FromXmlString's first argument. That
                ' DirectCast throws InvalidCastException if the sub-provider is of another type.
                Return GartaNiaObjectList(Of GartaNia.Fundamentals.Model.RuntimeMFRule.RuntimeMFRule).FromXmlString(DirectCast(Provider.RuntimeMFRule, ProviderBase(Of GartaNia.Fundamentals.Model.RuntimeMFRule.RuntimeMFRule)), response.ToString)
            End If
        End Function

        Public Overrides Function CheckName(ByVal runtimeMFRuleId As Integer, ByVal name As String) As Boolean
            Dim Request As New Provider.Request
            Request.Parameters.Add("runtimeMFRuleId", runtimeMFRuleId)
            Request.Parameters.Add("name", name)
            Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.RuntimeMFRule_CheckName, Request)
            ' Return Nothing in a Boolean function yields False, so a null reply reads as False.
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                ' CType from String to Boolean accepts True or False in any case, and numeric text
                ' where 0 gives False and 1 gives True. Any other text throws
                ' InvalidCastException.
                Return CType(response.ToString, Boolean)
            End If
        End Function

        Public Overrides Sub Delete(ByVal runtimeMFRuleId As Integer)
            Dim Request As New Provider.Request
            Request.Parameters.Add("runtimeMFRuleId", runtimeMFRuleId)
            ' Only the id is sent and the reply is not read, so the caller gets no sign of whether
            ' a rule was removed.
            WebServiceProvider.Execute(Enums.Job.RuntimeMFRule_Delete, Request)
        End Sub

        ''' <summary>
        ''' isShortLoadMode is always sent, as False when the caller omits it.
        ''' </summary>
        Public Overrides Function LoadAll(ByVal tableId As TableId, Optional ByVal isShortLoadMode As Boolean = False) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.RuntimeMFRule.RuntimeMFRule)
            Dim Request As New Provider.Request
            Request.Parameters.Add("tableId", tableId)
            Request.Parameters.Add("isShortLoadMode", isShortLoadMode)
            Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.RuntimeMFRule_LoadAll, Request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Dim dnList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.RuntimeMFRule.RuntimeMFRule)
                ' Parsed the same way as LoadForMapping, so the same null and cast rules apply.
                Return GartaNiaObjectList(Of GartaNia.Fundamentals.Model.RuntimeMFRule.RuntimeMFRule).FromXmlString(DirectCast(Provider.RuntimeMFRule, ProviderBase(Of GartaNia.Fundamentals.Model.RuntimeMFRule.RuntimeMFRule)), response.ToString)
            End If
        End Function

        ''' <summary>
        ''' No parameters are sent. Which rules count as enabled is decided on the server.
        ''' </summary>
        Public Overrides Function LoadEnabled() As GartaNiaObjectList(Of Model.RuntimeMFRule.RuntimeMFRule)
            Dim Request As New Provider.Request
            Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.RuntimeMFRule_LoadEnabled, Request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Dim dnList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.RuntimeMFRule.RuntimeMFRule)
                ' The null case and parsing match LoadAll.
                Return GartaNiaObjectList(Of GartaNia.Fundamentals.Model.RuntimeMFRule.RuntimeMFRule).FromXmlString(DirectCast(Provider.RuntimeMFRule, ProviderBase(Of GartaNia.Fundamentals.Model.RuntimeMFRule.RuntimeMFRule)), response.ToString)
            End If
        End Function

        Public Overrides Function LoadById(ByVal runtimeMFRuleId As Integer) As GartaNia.Fundamentals.Model.RuntimeMFRule.RuntimeMFRule
            Dim Request As New Provider.Request
            Request.Parameters.Add("runtimeMFRuleId", runtimeMFRuleId)
            Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.RuntimeMFRule_LoadById, Request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                ' A single rule is read from response.ToXmlElement with the base Provider, not
                ' from reply text with the typed sub-provider as the list loads do.
                Return GartaNia.Fundamentals.Model.RuntimeMFRule.RuntimeMFRule.FromXml(Provider, response.ToXmlElement)
            End If
        End Function

        Public Overrides Function Save(ByVal runtimeMFRule As GartaNia.Fundamentals.Model.RuntimeMFRule.RuntimeMFRule) As Integer
            Dim Request As New Provider.Request
            ' The rule travels as its own XML string under the single key runtimeMFRule. It is
            ' serialized before Execute, so an error in ToXmlString stops the save before any
            ' request goes out.
            Request.Parameters.Add("runtimeMFRule", runtimeMFRule.ToXmlString())
            Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.RuntimeMFRule_Save, Request)
            ' A null reply gives 0. A non-numeric reply throws InvalidCastException in CType.
            If response.ServerReturnedNull Then
                Return 0
            Else
                ' The reply text is converted with CType, so a reply of 12 returns 12 to the
                ' caller.
                Return CType(response.ToString, Integer)
            End If
        End Function

    End Class
End Namespace
