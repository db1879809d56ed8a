' Manages note profiles through the web service; each method sends one NoteProfile job through
' WebServiceProvider.Execute and converts the reply text. Integer results come from CInt, flags
' from CBool, and the profile list from GartaNiaObjectList.FromXmlString. Delete and Save read the
' reply without a ServerReturnedNull test, while the other methods return Nothing on a null reply,
' which the Boolean methods turn into False.
Namespace Model.Providers.WebService
    Public Class NoteProfile
        Inherits Model.Providers.NoteProfile

        Public ReadOnly Property WebServiceProvider As WebService.Provider
            Get
                Return CType(Provider, WebService.Provider)
            End Get
        End Property

        Public Sub New(ByVal provider As WebService.Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Sends the profile id under the key id and returns the reply as an integer; non-numeric
        ''' text raises InvalidCastException.
        ''' </summary>
        Public Overrides Function Delete(noteProfileId As Integer) As Integer
            Dim TransmitObject As New Provider.Request
            TransmitObject.Parameters.Add("id", noteProfileId)
            Dim ReceivedObject As Provider.Response = WebServiceProvider.Execute(Enums.Job.NoteProfile_Delete, TransmitObject)
            Return CInt(ReceivedObject.ToString)
        End Function

        ''' <summary>
        ''' Sends the profile id and a name as the CheckName job; CBool converts True, False or
        ''' numeric text and throws on any other text.
        ''' </summary>
        Public Overrides Function CheckName(noteProfileId As Integer, name As String) As Boolean
            Dim TransmitObject As New Provider.Request
            TransmitObject.Parameters.Add("noteProfileId", noteProfileId)
            TransmitObject.Parameters.Add("name", name)
            Dim ReceivedObject As Provider.Response = WebServiceProvider.Execute(Enums.Job.NoteProfile_CheckName, TransmitObject)
            If ReceivedObject.ServerReturnedNull Then
                Return Nothing
            Else
                Return CBool(ReceivedObject.ToString)
            End If
        End Function

        ''' <summary>
        ''' Sends an empty request and parses the reply as a profile list, returning Nothing rather
        ''' than an empty list on a null reply.
        ''' </summary>
        Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.NoteProfile)
            Dim TransmitObject As New Provider.Request
            Dim ReceivedObject As Provider.Response = WebServiceProvider.Execute(Enums.Job.NoteProfile_LoadAll, TransmitObject)

            If ReceivedObject.ServerReturnedNull = True Then
                Return Nothing
            End If

            Dim noteProfiles As New GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.NoteProfile)
            Return GartaNiaObjectList(Of Model.NoteProfile).FromXmlString(Provider.NoteProfile, ReceivedObject.ToString)
        End Function

        ''' <summary>
        ''' Sends the profile serialised as XML and returns the reply as an integer through CInt.
        ''' </summary>
        Public Overrides Function Save(ByVal noteProfile As Model.NoteProfile) As Integer
            Dim TransmitObject As New Provider.Request
            TransmitObject.Parameters.Add("noteProfile", noteProfile.ToXmlString)
            Dim ReceivedObject As Provider.Response = WebServiceProvider.Execute(Enums.Job.NoteProfile_Save, TransmitObject)
            Return CInt(ReceivedObject.ToString)
        End Function

        Public Overrides Function UserCanSeeProfile(noteProfileId As Integer, userId As Integer) As Boolean
            Dim TransmitObject As New Provider.Request
            TransmitObject.Parameters.Add("noteProfileId", noteProfileId)
            TransmitObject.Parameters.Add("userId", userId)
            Dim ReceivedObject As Provider.Response = WebServiceProvider.Execute(Enums.Job.NoteProfile_UserCanSeeProfile, TransmitObject)
            If ReceivedObject.ServerReturnedNull Then
                Return Nothing
            Else
                Return CBool(ReceivedObject.ToString)
            End If
        End Function
    End Class
End Namespace
