' Sends form-data operations to a remote service instead of handling them locally. Each method
' builds a Provider.Request with named parameters, runs the matching Job through
' WebServiceProvider.Execute, and converts the Response it gets back. Text replies are cast to
' Boolean or Integer. XML replies are rebuilt into a WFForm.FormData with FromXml. A server null
' becomes Nothing. The only thing the methods share is the provider handed to the constructor.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Providers.WebService

Namespace Model.Providers.WebService

    Public Class FormData
        Inherits Providers.FormData

        Public Sub New(ByVal provider As Provider)

            MyBase.New(provider) ' Can't use WebServiceProvider as this code will not compile
        End Sub

        ''' <summary>
        ''' Returns the inherited Provider typed as the web-service provider, which is how every
        ''' method below reaches Execute; it holds no state of its own.
        ''' </summary>
        Public ReadOnly Property WebServiceProvider As Provider
            Get
                Return Provider
            End Get
        End Property

        ''' <summary>
        ''' Only formDataId, parentId, parentType and name go into the request. The reply text goes
        ''' through CBool, so "True" yields True and text that is not a Boolean raises
        ''' InvalidCastException.
        ''' </summary>
        Public Overrides Function CheckName(formDataId As Integer, parentId As Integer, parentType As NodeType, ByVal name As String, copyPrompt As String, ByRef candidateName As String) As Boolean
            Dim request As New Provider.Request
            request.Parameters.Add("formDataId", formDataId)
            request.Parameters.Add("parentId", parentId)
            request.Parameters.Add("parentType", parentType)
            request.Parameters.Add("name", name)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.FormDataCheckName, request)
            Return CBool(response.ToString)
        End Function

        Public Overrides Sub Delete(formDataId As Integer)
            Dim request As New Provider.Request
            request.Parameters.Add("formDataId", formDataId)
            WebServiceProvider.Execute(Job.FormDataDelete, request)
        End Sub

        Public Overrides Function LoadById(formDataId As Integer, isLoadParts As Boolean) As Fundamentals.Model.WFForm.FormData
            Dim request As New Provider.Request
            request.Parameters.Add("formDataId", formDataId)
            request.Parameters.Add("isLoadParts", isLoadParts)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.FormDataLoad, request)
            ' A server null is passed on as Nothing, so callers must handle a missing record
            ' themselves.
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                ' The returned element is rebuilt into a model object bound to this same provider,
                ' so later calls on it go through the web service too.
                Dim formData As Model.WFForm.FormData = Model.WFForm.FormData.FromXml(Provider, response.ToXmlElement)
                Return formData
            End If
        End Function

        Public Overrides Sub Move(moveToId As Integer, moveToNodeType As NodeType, formDataId As Integer)
            Dim request As New Provider.Request
            request.Parameters.Add("formDataId", formDataId)
            request.Parameters.Add("moveToId", moveToId)
            ' The node type is sent as its integer value; an enum member whose value is 2 goes
            ' over as 2.
            request.Parameters.Add("moveToNodeType", CInt(moveToNodeType))
            WebServiceProvider.Execute(Job.FormDataMove, request)
        End Sub

        Public Overrides Function Save(formData As Fundamentals.Model.WFForm.FormData) As Integer
            Dim request As New Provider.Request
            ' The whole object travels as one XML string parameter.
            request.Parameters.Add("formData", formData.ToXmlString)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.FormDataSave, request)
            ' The reply is the saved record's id as text, parsed with CInt: a reply of "42"
            ' returns 42, and non-numeric text raises InvalidCastException.
            Return CInt(response.ToString)
        End Function

        Public Overrides Function GetNextFormId(formDataId As Integer, formId As Integer, currentFormId As Integer, customData As String) As Integer
            Dim request As New Provider.Request()
            request.Parameters.Add("formId", formId)
            request.Parameters.Add("formDataId", formDataId)
            request.Parameters.Add("currentFormId", currentFormId)
            request.Parameters.Add("customData", customData)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.FormDataGetNextFormId, request)
            ' There is no ServerReturnedNull check here, so the reply text is always parsed
            ' straight to an Integer with CInt.
            Return CInt(response.ToString)

        End Function

    End Class

End Namespace
