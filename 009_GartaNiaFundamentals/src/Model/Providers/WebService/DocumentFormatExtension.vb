' Sends the links between document formats and extensions to the remote service. Each method
' builds a Provider.Request from its arguments and runs it through WebServiceProvider.Execute with
' the matching Job. Save and Delete each act on one pair of format and extension Ids, and
' SaveListByFormat sends a whole list for one format as XML. LoadByFormat is the only method that
' reads a reply.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.WebService
    Public Class DocumentFormatExtension
        Inherits GartaNia.Fundamentals.Model.Providers.DocumentFormatExtension

        Public Sub New(provider As WebService.Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Exposes the base Provider typed as WebService.Provider; this holds because the
        ''' constructor only accepts that type.
        ''' </summary>
        Public ReadOnly Property WebServiceProvider() As WebService.Provider
            Get
                Return Me.Provider
            End Get
        End Property

        ''' <summary>
        ''' The two Ids together identify the single link, and the reply is never read.
        ''' </summary>
        Public Overrides Sub Delete(documentFormatId As Integer, documentExtensionId As Integer)
            Dim request As New Provider.Request
            request.Parameters.Add("documentFormatId", documentFormatId)
            request.Parameters.Add("documentExtensionId", documentExtensionId)
            WebServiceProvider.Execute(Job.DocumentFormatExtension_Delete, request)
        End Sub

        Public Overrides Sub Save(documentFormatId As Integer, documentExtensionId As Integer)
            Dim request As New Provider.Request
            request.Parameters.Add("documentFormatId", documentFormatId)
            request.Parameters.Add("documentExtensionId", documentExtensionId)
            WebServiceProvider.Execute(Job.DocumentFormatExtension_Save, request)
        End Sub

        Public Overrides Sub SaveListByFormat(documentFormatId As Integer, documentFormatExtensionList As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.DocumentFormatExtension))
            Dim request As New Provider.Request
            request.Parameters.Add("documentFormatId", documentFormatId)
            ' The list is serialized to one XML string, so the whole set goes in a single call
            ' instead of one Save per item.
            request.Parameters.Add("documentFormatExtensionList", documentFormatExtensionList.ToXmlString)
            WebServiceProvider.Execute(Job.DocumentFormatExtension_SaveListByFormat, request)
        End Sub

        Public Overrides Function LoadByFormat(format As Model.DocumentFormat) As GartaNiaObjectList(Of Model.DocumentFormatExtension)
            Dim request As New Provider.Request
            ' The full format is sent as XML rather than just its Id, even though the job is named
            ' LoadByFormatId; a null reply returns Nothing, not an empty list.
            request.Parameters.Add("documentFormat", format.ToXmlString)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.DocumentFormatExtension_LoadByFormatId, request)

            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Dim documentFormatExtensionList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.DocumentFormatExtension)
                Return documentFormatExtensionList.FromXmlString(Of GartaNia.Fundamentals.Model.DocumentFormatExtension)(Me.Provider.DocumentFormatExtension, response.ToString)
            End If
        End Function

    End Class
End Namespace
