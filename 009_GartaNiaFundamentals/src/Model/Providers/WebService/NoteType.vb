' Saves, deletes, checks and loads note types, sending each operation as one NoteType job through
' WebServiceProvider.Execute. LoadAll and LoadById first test CacheExists and, when it holds,
' answer from SharedOfflineProvider.NoteType without any web call. With no cache, LoadById has no
' job of its own: it downloads the whole list through LoadAll and picks the match. A null reply
' gives Nothing, which Save returns as 0 and the Boolean methods as False.
Namespace Model.Providers.WebService

    Public Class NoteType
        Inherits Model.Providers.NoteType

        Public ReadOnly Property WebServiceProvider As WebService.Provider
            Get
                Return CType(Provider, WebService.Provider)
            End Get
        End Property

        Public Sub New(ByVal provider As WebService.Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Returns the integer the server sends back, converted by CType; non-numeric text raises
        ''' InvalidCastException.
        ''' </summary>
        Public Overrides Function Save(ByVal noteType As Model.NoteType) As Integer
            Dim TransmitObject As New Provider.Request
            TransmitObject.Parameters.Add("noteType", noteType.ToXmlString)
            Dim ReceivedObject As Provider.Response = WebServiceProvider.Execute(Enums.Job.NoteType_Save, TransmitObject)
            If ReceivedObject.ServerReturnedNull = True Then
                Return Nothing
            Else
                Return CType(ReceivedObject.ToString, Integer)
            End If
        End Function

        ''' <summary>
        ''' Sends only noteTypeId and does not read the reply.
        ''' </summary>
        Public Overrides Sub Delete(noteTypeId As Integer)
            Dim TransmitObject As New Provider.Request
            TransmitObject.Parameters.Add("noteTypeId", noteTypeId)
            WebServiceProvider.Execute(Enums.Job.NoteType_Delete, TransmitObject)
        End Sub

        ''' <summary>
        ''' Sends noteTypeId as the InUse job; CType to Boolean accepts True, False or numeric text.
        ''' </summary>
        Public Overrides Function InUse(noteTypeId As Integer) As Boolean
            Dim TransmitObject As New Provider.Request
            TransmitObject.Parameters.Add("noteTypeId", noteTypeId)
            Dim ReceivedObject As Provider.Response = WebServiceProvider.Execute(Enums.Job.NoteType_InUse, TransmitObject)
            If ReceivedObject.ServerReturnedNull = True Then
                Return Nothing
            Else
                Return CType(ReceivedObject.ToString, Boolean)
            End If
        End Function

        Public Overrides Function CheckName(noteTypeId As Integer, name As String) As Boolean
            Dim TransmitObject As New Provider.Request
            TransmitObject.Parameters.Add("noteTypeId", noteTypeId)
            TransmitObject.Parameters.Add("name", name)
            Dim ReceivedObject As Provider.Response = WebServiceProvider.Execute(Enums.Job.NoteType_CheckName, TransmitObject)
            If ReceivedObject.ServerReturnedNull = True Then
                Return Nothing
            Else
                Return CBool(ReceivedObject.ToString)
            End If
        End Function

        Public Overrides Function LoadAll() As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.NoteType)
            ' When a cache is present, the offline provider's list is returned and no request is
            ' sent.
            If CacheExists Then
                Return SharedOfflineProvider.NoteType.LoadAll
            End If

            Dim transmitObject As New Provider.Request
            Dim receivedObject As Provider.Response = WebServiceProvider.Execute(Enums.Job.NoteType_LoadAll, transmitObject)

            If receivedObject.ServerReturnedNull = True Then
                Return Nothing
            Else
                Dim noteAttribs As New GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.NoteType)
                Return GartaNiaObjectList(Of Model.NoteType).FromXmlString(Provider.NoteType, receivedObject.ToString)
            End If
        End Function

        Public Overrides Function LoadById(ByVal noteTypeId As Integer) As Model.NoteType
            If CacheExists Then
                Return SharedOfflineProvider.NoteType.LoadById(noteTypeId)
            End If

            ' LoadAll repeats the CacheExists test, so without a cache each lookup downloads the
            ' full list.
            Dim list As Model.GartaNiaObjectList(Of Model.NoteType) = LoadAll()
            If list IsNot Nothing Then
                ' Returns the first note type whose NoteTypeId matches, or Nothing when none does;
                ' for a list with ids 3, 5, 5 and noteTypeId 5, the earlier of the two matches is
                ' returned.
                Return list.Where(Function(t) t.NoteTypeId = noteTypeId).FirstOrDefault()
            Else
                Return Nothing
            End If
        End Function

    End Class
End Namespace
