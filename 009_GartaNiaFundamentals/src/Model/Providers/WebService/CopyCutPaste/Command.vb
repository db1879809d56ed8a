' Asks the server to paste shortcuts of the given objects at a destination node and returns the
' idents the server sends back. The object list travels as one XML string. The reply is parsed
' back into an ident list with the provider's CopyCutPasteObjectIdent as the item factory, and a
' null reply yields Nothing.
Imports GartaNia.Fundamentals.Model.Providers.WebService
Imports GartaNia.Fundamentals.Model.CopyCutPaste
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.WebService.CopyCutPaste
    Public Class Command
        Inherits GartaNia.Fundamentals.Model.Providers.CopyCutPaste.Command

        Sub New(provider As GartaNia.Fundamentals.Model.Providers.WebService.Provider)
            MyBase.New(provider)
        End Sub


        ''' <summary>
        ''' Narrows the inherited Provider to the web-service type that owns Execute.
        ''' </summary>
        Public ReadOnly Property WebServiceProvider As GartaNia.Fundamentals.Model.Providers.WebService.Provider
            Get
                Return Provider
            End Get
        End Property


        Public Overrides Function Paste_Shortcut(destinationId As Integer, destinationType As Enums.NodeType, objectIdentList As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.CopyCutPaste.ObjectIdent)) As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.CopyCutPaste.ObjectIdent)
            Dim request As New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request
            request.Parameters.Add("destinationId", destinationId)
            request.Parameters.Add("destinationType", destinationType)
            request.Parameters.Add("objectIdentList", objectIdentList.ToXmlString)

            ' The destination id, its node type and the serialized ident list are all the server
            ' gets for this job.
            Dim response = WebServiceProvider.Execute(Job.CopyCutPaste_Command_Paste_Shortcut, request)

            If response.ServerReturnedNull Then
                Return Nothing
            End If

            Dim listToReturn As New GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.CopyCutPaste.ObjectIdent)
            ' Unlike the conversation loads, a parse error here is not caught and reaches the
            ' caller.
            Return GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.CopyCutPaste.ObjectIdent).FromXmlString(Provider.CopyCutPasteObjectIdent, response.ToString)
        End Function
    End Class
End Namespace
