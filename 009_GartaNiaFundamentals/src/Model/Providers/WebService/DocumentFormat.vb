' Carries out document-format reads and writes by calling a remote service. Each method puts its
' arguments into a Provider.Request under fixed parameter names and runs it through
' WebServiceProvider.Execute with the matching Job value. It then turns the Response back into
' model objects, an Integer or a Boolean. A reply flagged ServerReturnedNull becomes Nothing, 0 or
' False, depending on the return type. LoadAll is the only method that can skip the service and
' answer from SharedOfflineProvider.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.WebService
    Public Class DocumentFormat
        Inherits GartaNia.Fundamentals.Model.Providers.DocumentFormat

        Public Sub New(provider As WebService.Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Exposes the base Provider typed as WebService.Provider so that Execute can be called on
        ''' it; the constructor only accepts a WebService.Provider.
        ''' </summary>
        Public ReadOnly Property WebServiceProvider() As WebService.Provider
            Get
                Return Me.Provider
            End Get
        End Property

        Public Overrides Function LoadAll(loadExtensions As Boolean) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.DocumentFormat)
            ' The offline copy answers only when CacheExists is true and extensions are not
            ' wanted, so a call with loadExtensions True always goes to the service.
            If CacheExists And Not loadExtensions Then
                Return SharedOfflineProvider.DocumentFormat.LoadAll(False)
            End If

            Dim request As New Provider.Request
            request.Parameters.Add("loadExtensions", loadExtensions)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.DocumentFormat_LoadAll, request)

            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Dim documentFormatList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.DocumentFormat)
                ' The reply text is parsed as a list of formats, and this provider's
                ' DocumentFormat member is handed to the parser.
                Return documentFormatList.FromXmlString(Of GartaNia.Fundamentals.Model.DocumentFormat)(Me.Provider.DocumentFormat, response.ToString)
            End If
        End Function

        Public Overrides Function LoadById(documentFormatId As Integer) As GartaNia.Fundamentals.Model.DocumentFormat
            Dim request As New Provider.Request
            request.Parameters.Add("documentFormatId", documentFormatId)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.DocumentFormat_LoadById, request)

            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Dim documentFormat As GartaNia.Fundamentals.Model.DocumentFormat
                ' A single format comes back as an XML element rather than as list text, so
                ' FromXml builds it directly.
                documentFormat = GartaNia.Fundamentals.Model.DocumentFormat.FromXml(Me.Provider, response.ToXmlElement)

                Return documentFormat
            End If
        End Function

        Public Overrides Function Save(documentFormat As GartaNia.Fundamentals.Model.DocumentFormat) As Integer
            Dim request As New Provider.Request
            ' The whole format travels as XML, and the reply is taken as an Integer by implicit
            ' conversion: a reply of "17" returns 17, and a null reply returns 0.
            request.Parameters.Add("documentFormat", documentFormat.ToXmlString)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.DocumentFormat_Save, request)

            If response.ServerReturnedNull Then
                Return 0
            Else
                Return response.ToString
            End If
        End Function

        Public Overrides Sub Delete(documentFormatId As Integer)
            Dim request As New Provider.Request
            request.Parameters.Add("documentFormatId", documentFormatId)
            ' The response is discarded, so the caller gets no result back from the service.
            WebServiceProvider.Execute(Job.DocumentFormat_Delete, request)
        End Sub

        Public Overrides Function ChekName(documentFormatId As Integer, DisplayName As String) As Boolean
            Dim request As New Provider.Request
            request.Parameters.Add("documentFormatId", documentFormatId)
            request.Parameters.Add("displayName", DisplayName)
            ' The reply text is turned into a Boolean by implicit conversion, so the service's
            ' answer decides the result, and a null reply counts as False.
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.DocumentFormat_ChekName, request)
            If response.ServerReturnedNull Then
                Return False
            End If
            Return response.ToString

        End Function
        Public Overrides Function InUse(DisplayName As String) As Boolean
            Dim request As New Provider.Request

            request.Parameters.Add("displayName", DisplayName)
            ' Only the display name is sent; as in ChekName, a null reply yields False.
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.DocumentFormat_InUse, request)
            If response.ServerReturnedNull Then
                Return False
            End If
            Return response.ToString
        End Function

    End Class
End Namespace
