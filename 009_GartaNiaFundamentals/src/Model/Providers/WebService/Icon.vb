' Carries icon operations from the client model to the web service. Each method packs its
' arguments into a Provider.Request under fixed parameter names and runs it through
' WebServiceProvider.Execute with a Job value chosen per operation. The returned Provider.Response
' is then turned back into a result. Single values come back as text and are converted with CBool
' or CInt, while icons and icon lists come back as XML and are rebuilt through FromXml or
' FromXmlString. When a response is flagged ServerReturnedNull, each method falls back to False, 0
' or Nothing, depending on its return type. No state is kept between calls beyond the provider
' handed to the constructor.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Icon

Namespace Model.Providers.WebService
    Public Class Icon
        Inherits GartaNia.Fundamentals.Model.Providers.Icon.Icon

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Every call in this class goes through this cast of the base Provider; if that provider
        ''' is not a WebService.Provider, CType throws InvalidCastException on first use rather than
        ''' in the constructor.
        ''' </summary>
        Private ReadOnly Property WebServiceProvider() As WebService.Provider
            Get
                Return CType(Provider, WebService.Provider)
            End Get
        End Property

        ''' <summary>
        ''' geeft aan dat de naam uniek is binnen de ou
        ''' </summary>
        ''' <param name="iconId"></param>
        ''' <param name="name"></param>
        ''' <param name="parentId"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides Function CheckName(ByVal iconId As Integer, ByVal name As String, ByVal parentId As Integer) As Boolean
            ' The three values are sent under the keys iconId, name and parentId, and the
            ' uniqueness test itself is done by the service for the Icon_CheckName job.
            Dim request As New WebService.Provider.Request
            request.Parameters.Add("iconId", iconId)
            request.Parameters.Add("name", name)
            request.Parameters.Add("parentId", parentId)
            Dim resp As WebService.Provider.Response = WebServiceProvider.Execute(Job.Icon_CheckName, request)
            ' An empty answer from the server is reported as False, so a caller cannot tell "name
            ' taken" apart from "no answer".
            If resp.ServerReturnedNull Then
                Return False
            End If
            ' The response text is converted by CBool: "True" gives True, a numeric text such as
            ' "0" gives False, and any other text throws InvalidCastException.
            Return CBool(resp.ToString)
        End Function
        ''' <summary>
        ''' returnt alle Icons die behoren toe aan een IconFolder
        ''' </summary>
        Public Overrides Function LoadByIconFolderId(ByVal iconFolderId As Integer) As GartaNiaObjectList(Of Model.Icon.Icon)
            ' Only the folder id is sent; the service selects the icons and returns them as one
            ' XML string.
            Dim request As New WebService.Provider.Request
            request.Parameters.Add("iconFolderId", iconFolderId)
            Dim resp As WebService.Provider.Response = WebServiceProvider.Execute(Job.Icon_LoadByIconFolder, request)
            ' Callers get Nothing here, not an empty list, so they must check for Nothing before
            ' iterating.
            If resp.ServerReturnedNull Then
                Return Nothing
            End If
            Dim iconList As New GartaNiaObjectList(Of Model.Icon.Icon)
            ' Me.Provider.Icon is handed to FromXmlString as the provider that each rebuilt icon
            ' is bound to.
            Return GartaNiaObjectList(Of Model.Icon.Icon).FromXmlString(Me.Provider.Icon, resp.ToString)
        End Function
        ''' <summary>
        ''' returnt alle Icons
        ''' </summary>
        Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.Icon.Icon)
            ' The request carries no parameters, so the result depends only on the Icon_LoadAll
            ' job on the service side.
            Dim request As New WebService.Provider.Request
            Dim resp As WebService.Provider.Response = WebServiceProvider.Execute(Job.Icon_LoadAll, request)
            If resp.ServerReturnedNull Then
                Return Nothing
            End If
            Dim iconList As New GartaNiaObjectList(Of Model.Icon.Icon)
            Return GartaNiaObjectList(Of Model.Icon.Icon).FromXmlString(Me.Provider.Icon, resp.ToString)
        End Function

        ''' <summary>
        ''' laad een Icon op basis van een id
        ''' </summary>
        ''' <param name="iconId"></param>
        ''' <param name="loadData"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides Function LoadById(ByVal iconId As Integer, ByVal loadData As Boolean) As Model.Icon.Icon
            ' loadData is sent as a raw Boolean next to the id, and it is left to the service how
            ' much of the icon it returns.
            Dim request As New WebService.Provider.Request
            request.Parameters.Add("iconId", iconId)
            request.Parameters.Add("loadData", loadData)
            Dim resp As WebService.Provider.Response = WebServiceProvider.Execute(Job.Icon_LoadById, request)
            If resp.ServerReturnedNull Then
                Return Nothing
            Else
                ' Unlike the list loaders, this parses the response as an XmlElement and binds the
                ' icon to the whole provider rather than to Provider.Icon.
                Return GartaNia.Fundamentals.Model.Icon.Icon.FromXml(Me.Provider, resp.ToXmlElement)
            End If
        End Function

        ''' <summary>
        ''' insert/update Icon
        ''' </summary>
        ''' <param name="icon"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides Function Save(ByVal icon As Model.Icon.Icon) As Integer
            Dim request As New WebService.Provider.Request
            ' The whole icon is serialized to XML with ToXmlString, so the service receives every
            ' property, whether the save is an insert or an update.
            request.Parameters.Add("icon", icon.ToXmlString)
            Dim resp As WebService.Provider.Response = WebServiceProvider.Execute(Job.Icon_Save, request)
            If resp.ServerReturnedNull Then
                ' 0 is the fallback when the server sent nothing back.
                Return 0
            Else
                ' The service answer is parsed with CInt; for example "42" gives 42, and
                ' non-numeric text throws InvalidCastException.
                Return CInt(resp.ToString)
            End If
        End Function

        ''' <summary>
        ''' zoek iconen op basis van derb name
        ''' </summary>
        ''' <param name="partOfName"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides Function Search(ByVal partOfName As String) As GartaNiaObjectList(Of Model.Icon.Icon)
            Dim request As New WebService.Provider.Request
            ' partOfName is passed unchanged, and the matching rules are those of the
            ' Icon_SearchByName job on the service.
            request.Parameters.Add("partOfName", partOfName)
            Dim resp As WebService.Provider.Response = WebServiceProvider.Execute(Job.Icon_SearchByName, request)
            If resp.ServerReturnedNull Then
                Return Nothing
            End If
            Dim iconList As New GartaNiaObjectList(Of Model.Icon.Icon)
            Return GartaNiaObjectList(Of Model.Icon.Icon).FromXmlString(Me.Provider.Icon, resp.ToString)
        End Function

        ''' <summary>
        ''' delete de Icon
        ''' </summary>
        ''' <param name="iconId"></param>
        ''' <remarks></remarks>
        Public Overrides Sub Delete(ByVal iconId As Integer)
            ' The Execute result is not read, so a delete gives the caller no success or failure
            ' value from the response.
            Dim request As New WebService.Provider.Request
            request.Parameters.Add("iconId", iconId)
            WebServiceProvider.Execute(Job.Icon_Delete, request)
        End Sub

        ''' <summary>
        ''' verplaats een Icon naar een andere Icon folder
        ''' </summary>
        ''' <param name="moveIconId"></param>
        ''' <param name="moveToId"></param>
        ''' <remarks></remarks>
        Public Overrides Sub Move(ByVal moveIconId As Integer, ByVal moveToId As Integer)
            ' Both ids are sent as is, and the service performs the move; the response is ignored.
            Dim request As New WebService.Provider.Request
            request.Parameters.Add("moveIconId", moveIconId)
            request.Parameters.Add("moveToId", moveToId)
            WebServiceProvider.Execute(Job.Icon_Move, request)
        End Sub

        ''' <summary>
        ''' geeft true terug indien er organizationalUnits hangen aan die Icon
        ''' </summary>
        ''' <param name="iconId"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides Function InUse(ByVal iconId As Integer) As Boolean
            Dim request As New WebService.Provider.Request
            request.Parameters.Add("iconId", iconId)
            ' With Option Infer, resp takes the return type of Execute, which is the same
            ' Provider.Response used in the other methods.
            Dim resp = WebServiceProvider.Execute(Job.Icon_InUse, request)
            If resp.ServerReturnedNull Then
                ' A missing answer is read as "not in use", which would let a caller proceed to
                ' Delete.
                Return False
            Else
                Return CBool(resp.ToString)
            End If
        End Function
    End Class

End Namespace
