' Relays document indexing requests to the web service. Two loaders fetch indexing records and
' rebuild them from the response as an XmlElement, bound to Provider.DocumentIndexing. A third
' call triggers UpdateDictionaryAndLanguage on the server and returns nothing. A null server
' answer yields Nothing for the loaders.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.WebService.Indexing
    Public Class DocumentIndexing
        Inherits GartaNia.Fundamentals.Model.Providers.Indexing.DocumentIndexing

        Public Sub New(ByVal provider As WebService.Provider)
            MyBase.New(provider)
        End Sub

        Public ReadOnly Property WebServiceProvider() As WebService.Provider
            Get
                Return CType(Provider, WebService.Provider)
            End Get
        End Property

#Region " LOAD "

        ''' <summary>
        ''' Sends an empty request for the Indexing_LoadAllImages job and rebuilds the list with
        ''' FromXml, not FromXmlString.
        ''' </summary>
        Public Overrides Function LoadAllImages() As GartaNiaObjectList(Of Fundamentals.Model.Indexing.DocumentIndexing)
            Dim request As New Provider.Request
            Dim resp As Provider.Response = WebServiceProvider.Execute(Job.Indexing_LoadAllImages, request)
            If resp.ServerReturnedNull Then
                Return Nothing
            Else
                Return GartaNiaObjectList(Of Fundamentals.Model.Indexing.DocumentIndexing).FromXml(Me.Provider.DocumentIndexing, resp.ToXmlElement)
            End If
        End Function


        ''' <summary>
        ''' The same as LoadAllImages but for the Indexing_LoadAll job; Nothing comes back on a null
        ''' answer.
        ''' </summary>
        Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.Indexing.DocumentIndexing)
            Dim request As New Provider.Request
            Dim resp As Provider.Response = WebServiceProvider.Execute(Job.Indexing_LoadAll, request)
            If resp.ServerReturnedNull Then
                Return Nothing
            Else
                Return GartaNiaObjectList(Of Model.Indexing.DocumentIndexing).FromXml(Me.Provider.DocumentIndexing, resp.ToXmlElement)
            End If
        End Function
#End Region
        Public Overrides Sub UpdateDictionaryAndLanguage(optimizeIndexes As Boolean)
            Dim request As New Provider.Request
            ' optimizeIndexes is sent as text from ToString ("True" or "False"), unlike the other
            ' Boolean parameters in these classes, which are added as raw Boolean values.
            request.Parameters.Add("optimizeIndexes", optimizeIndexes.ToString)
            WebServiceProvider.Execute(Job.Indexing_UpdateDictionaryAndLanguage, request)
        End Sub
    End Class
End Namespace
