' Web-service implementation of the form-version provider. Each override sends named parameters
' through WebServiceProvider.Execute, and the loaders turn the reply into one FormVersion or a
' list, returning Nothing on a server-side null.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Enums.Job
Imports GartaNia.Fundamentals.Model.MetaForms
Imports CommonClasses

Namespace Model.Providers.WebService.MetaForms
    Public Class FormVersion
        Inherits GartaNia.Fundamentals.Model.Providers.MetaForms.FormVersion

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public ReadOnly Property WebServiceProvider() As Provider
            Get
                Return Provider
            End Get
        End Property

        ''' <summary>
        ''' Parses all versions of one form from the reply text with FromXmlString and
        ''' Provider.MetaForms_FormVersion. A null from the server gives Nothing, not an empty list.
        ''' </summary>
        Public Overrides Function LoadByFormId(formId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.FormVersion)
            Dim request = New Provider.Request()
            request.Parameters.Add("formId", formId)

            Dim response = WebServiceProvider.Execute(Designer_MetaFormVersionConfig_LoadByFormId, request)

            If response.ServerReturnedNull Then
                Return Nothing
            End If

            Dim formVersionList = New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.FormVersion)()
            Return GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.FormVersion).FromXmlString(Provider.MetaForms_FormVersion, response.ToString())
        End Function

        ''' <summary>
        ''' Reads the reply as an XML element and builds the FormVersion with FromXml and this
        ''' provider.
        ''' </summary>
        Public Overrides Function LoadById(formVersionId As Integer) As GartaNia.Fundamentals.Model.MetaForms.FormVersion
            Dim request = New Provider.Request()
            request.Parameters.Add("formVersionId", formVersionId)

            Dim response = WebServiceProvider.Execute(Designer_MetaFormVersionConfig_Load, request)
            If response.ServerReturnedNull Then
                Return Nothing
            End If

            Return GartaNia.Fundamentals.Model.MetaForms.FormVersion.FromXml(Provider, response.ToXmlElement())
        End Function

        ''' <summary>
        ''' Sends only the form id and discards the reply.
        ''' </summary>
        Public Overrides Sub RemoveHistory(formId As Integer)
            Dim request = New Provider.Request()
            request.Parameters.Add("formId", formId)
            WebServiceProvider.Execute(Designer_MetaFormVersionConfig_RemoveHistory, request)
        End Sub

        ''' <summary>
        ''' The argument FormId is sent under the lower-case key "formId".
        ''' </summary>
        Public Overrides Sub RemoveOldDesignerVersions(FormId As Integer)
            Dim request = New Provider.Request()
            request.Parameters.Add("formId", FormId)
            WebServiceProvider.Execute(Designer_MetaFormVersionConfig_RemoveOldDesignerVerisons, request)
        End Sub

        ''' <summary>
        ''' Sends the form id and version id together. The reply is discarded, so no local form or
        ''' version object changes here.
        ''' </summary>
        Public Overrides Sub RollbackVersion(formId As Integer, versionId As Integer)
            Dim request = New Provider.Request()
            request.Parameters.Add("formId", formId)
            request.Parameters.Add("versionId", versionId)
            WebServiceProvider.Execute(Designer_MetaFormVersionConfig_RollbackVersion, request)
        End Sub

        Public Overrides Sub ReloadVersionList(form As GartaNia.Fundamentals.Model.MetaForms.Form)
        End Sub
    End Class
End Namespace
