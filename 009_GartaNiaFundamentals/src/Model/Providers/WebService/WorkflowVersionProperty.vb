' Saves, loads and deletes workflow version properties by sending named jobs with keyed parameters
' through the web service provider given to the constructor. Each operation builds a Request,
' executes it, and turns the Response into its result: nothing for delete, an XML-parsed list for
' loads, an integer for saves.
Imports GartaNia.Fundamentals.Model.Providers.WebService
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.Webservice
  Public Class WorkflowVersionProperty
    Inherits Fundamentals.Model.Providers.WorkflowVersionProperty

    Public Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

    Public ReadOnly Property WebServiceProvider As Fundamentals.Model.Providers.WebService.Provider
      Get
        Return Me.Provider
      End Get
    End Property

    Public Overrides Sub Delete(workflowVersionPropertyId As Integer)
      Dim parameters As New Provider.Request
      parameters.Parameters.Add("id", workflowVersionPropertyId)

      WebServiceProvider.Execute(Job.WorkflowVersionProperty_Delete, parameters)
    End Sub

    Public Overrides Function LoadByWorkflowVersionId(workflowVersionId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Workflow.WorkflowVersionProperty)
      Dim parameters As New Provider.Request
      parameters.Parameters.Add("workflowVersionId", workflowVersionId)

      Dim response As Provider.Response = WebServiceProvider.Execute(Job.WorkflowVersionProperty_LoadByWrokflowVersion, parameters)
      ' A null server reply yields Nothing rather than an empty list, so callers must check for
      ' Nothing.
      If response.ServerReturnedNull Then
        Return Nothing
      Else
        ' The response text is XML, parsed into the list together with the provider's
        ' WorkflowVersionProperty member.
        Return GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Workflow.WorkflowVersionProperty).FromXmlString(Me.Provider.WorkflowVersionProperty, response.ToString)
      End If
    End Function

    Public Overrides Function Save(workflowVersionProperty As GartaNia.Fundamentals.Model.Workflow.WorkflowVersionProperty) As Integer
      Dim parameters As New Provider.Request
      ' The property is sent as an XML string under the key "workflowVersionProperty".
      parameters.Parameters.Add("workflowVersionProperty", workflowVersionProperty.ToXmlString)

      Dim response As Provider.Response = WebServiceProvider.Execute(Job.WorkflowVersionProperty_Save, parameters)
      If response.ServerReturnedNull Then
        ' Nothing returned from an Integer function becomes 0, so a null reply reaches callers as
        ' 0.
        Return Nothing
      Else
        ' The reply text is converted with CInt, so "42" becomes 42, while non-numeric text
        ' throws.
        Return CInt(response.ToString)
      End If
    End Function
  End Class
End Namespace
