' Provides meta form skin operations over a web service, with an offline store taking precedence
' for reads. LoadAll, LoadById and LoadDefault first ask Model.Provider.SharedOfflineProvider
' whether offline skin data exists, and if it does they return its answer without contacting the
' server. Otherwise LoadById and LoadDefault fetch the full list through LoadAll and search it
' locally, so each costs one full list transfer. Delete, Save, IsUsed, CheckName, ApplyToMetaForms
' and SetAsDefault go straight to the server through Execute.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model


Namespace Model.Providers.WebService
Public Class MetaFormSkin
    Inherits GartaNia.Fundamentals.Model.Providers.MetaFormSkin


    Public Sub New(provider As Provider)
        MyBase.New(provider)
    End Sub

#Region " Private Properties "

    ''' <summary>
    ''' Gives access to Execute by casting the base class's Provider to the web-service type.
    ''' </summary>
    Private ReadOnly Property WebServiceProvider() As Provider
        Get
            Return CType(Provider, Provider)
        End Get
    End Property

#End Region


    Public Overrides Function Delete(metaFormSkinId As Integer) As Integer
        Dim request As New Provider.Request
        request.Parameters.Add("metaFormSkinId", metaFormSkinId)
        ' The reply text is converted directly to an Integer. A reply that is not numeric makes
        ' CInt throw.
        Return CInt(WebServiceProvider.Execute(Job.MetaFormSkin__Delete, request).ToString)
    End Function
    Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.MetaFormSkin)
        If Model.Provider.SharedOfflineProvider.MetaForms_Skin.IsOfflineExists Then Return Model.Provider.SharedOfflineProvider.MetaForms_Skin.LoadAll

        Dim request As New Provider.Request
        Dim response As Provider.Response = WebServiceProvider.Execute(Job.MetaFormSkin_LoadAll, request)
        If response.ServerReturnedNull Then Return Nothing

        Dim data As New GartaNiaObjectList(Of Model.MetaFormSkin)
        Return GartaNiaObjectList(Of Model.MetaFormSkin).FromXmlString(Me.Provider.MetaForms_Skin, response.ToString)
    End Function
    Public Overrides Function IsUsed(metaFormSkinId As Integer) As Boolean
        Dim request As New Provider.Request
        request.Parameters.Add("metaFormSkinId", metaFormSkinId)
        Dim response As Provider.Response = WebServiceProvider.Execute(Job.MetaFormSkin__IsUsed, request)
        If response.ServerReturnedNull Then Return False

        Return CBool(response.ToString)
    End Function
    ''' <summary>
    ''' The form ids are passed as one string, exactly as the caller built it.
    ''' </summary>
    Public Overrides Sub ApplyToMetaForms(metaFormIdList As String, metaFormSkinId As Integer)
        Dim request As New Provider.Request
        request.Parameters.Add("metaFormIdList", metaFormIdList)
        request.Parameters.Add("metaFormSkinId", metaFormSkinId)
        WebServiceProvider.Execute(Job.MetaFormSkin__ApplyToMetaForms, request)
    End Sub
    Public Overrides Function CheckName(id As Integer, name As String) As Boolean
        Dim request As New Provider.Request
        request.Parameters.Add("id", id)
        request.Parameters.Add("name", name)
        Dim response As Provider.Response = WebServiceProvider.Execute(Job.MetaFormSkin__CheckName, request)
        If response.ServerReturnedNull Then Return False

        Return CBool(response.ToString)
    End Function
    Public Overrides Function LoadById(metaFormSkinId As Integer) As Model.MetaFormSkin
        ' Example: if LoadAll returns skins with ids 3 and 5, asking for 5 returns that skin and
        ' asking for 7 returns Nothing. If two entries shared an id, the first in list order would
        ' be returned.
        If Model.Provider.SharedOfflineProvider.MetaForms_Skin.IsOfflineExists Then Return Model.Provider.SharedOfflineProvider.MetaForms_Skin.LoadById(metaFormSkinId)

        Dim l As GartaNiaObjectList(Of Model.MetaFormSkin) = Me.LoadAll

        If l Is Nothing Then Return Nothing
        If l.Where(Function(t) (t.Id = metaFormSkinId)).Count = 0 Then Return Nothing
        Return l.Where(Function(t) (t.Id = metaFormSkinId)).First
    End Function
    Public Overrides Function Save(metaFormSkin As Model.MetaFormSkin) As Integer
        Dim request As New Provider.Request
        request.Parameters.Add("metaFormSkin", metaFormSkin.ToXmlString)
        ' The skin is sent as an XML string, and the reply text is converted directly to the
        ' returned Integer.
        Return CInt(WebServiceProvider.Execute(Job.MetaFormSkin_Save, request).ToString)
    End Function
    Public Overrides Sub SetAsDefault(metaFormSkinId As Integer)
        Dim request As New Provider.Request
        request.Parameters.Add("metaFormSkinId", metaFormSkinId)
        WebServiceProvider.Execute(Job.MetaFormSkin__SetAsDefault, request)
    End Sub
    ''' <summary>
    ''' Returns an id, not a skin: the first skin flagged IsDefault in list order, or 0 when the
    ''' list is missing or no skin is flagged.
    ''' </summary>
    Public Overrides Function LoadDefault() As Integer
        If Model.Provider.SharedOfflineProvider.MetaForms_Skin.IsOfflineExists Then Return Model.Provider.SharedOfflineProvider.MetaForms_Skin.LoadDefault

        Dim l As GartaNiaObjectList(Of Model.MetaFormSkin) = Me.LoadAll
        If l Is Nothing Then Return 0
        If l.Where(Function(t) (t.IsDefault)).Count = 0 Then Return 0

        Return (l.Where(Function(t) (t.IsDefault)).First.Id)
    End Function

End Class
End Namespace
