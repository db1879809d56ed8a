' Saves, deletes, counts and loads notes through the web service. Each method packs its arguments
' into a Provider.Request, runs one Note job through WebServiceProvider.Execute and, except
' Delete, converts the reply text. Notes go out serialised by ToXmlString and come back through
' Model.Note.FromXml or GartaNiaObjectList.FromXmlString. A reply flagged ServerReturnedNull
' yields Nothing, which Save turns into 0 and HasNotes into False.
Namespace Model.Providers.WebService
    Public Class Note
        Inherits Model.Providers.Note

        Public ReadOnly Property WebServiceProvider As WebService.Provider
            Get
                Return CType(Provider, WebService.Provider)
            End Get
        End Property

        Public Sub New(ByVal provider As WebService.Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Sends the note as XML under the key note; the reply is not read, so nothing is returned.
        ''' </summary>
        Public Overrides Sub Delete(ByVal note As Model.Note)
            Dim TransmitObject As New Provider.Request
            TransmitObject.Parameters.Add("note", note.ToXmlString)
            WebServiceProvider.Execute(Enums.Job.Note_Delete, TransmitObject)
        End Sub

        ''' <summary>
        ''' Returns the integer the server sends back; CType raises InvalidCastException if the
        ''' reply text is not numeric, and a null reply gives 0.
        ''' </summary>
        Public Overrides Function Save(ByVal note As Model.Note) As Integer
            Dim TransmitObject As New Provider.Request
            TransmitObject.Parameters.Add("Note", note.ToXmlString)
            Dim ReceivedObject As Provider.Response = WebServiceProvider.Execute(Enums.Job.Note_Save, TransmitObject)
            If ReceivedObject.ServerReturnedNull = True Then
                Return Nothing
            Else
                Return CType(ReceivedObject.ToString, Integer)
            End If
        End Function

        Public Overrides Function HasNotes(recordId As Integer, tableId As Enums.TableId) As Boolean
            Dim TransmitObject As New Provider.Request
            TransmitObject.Parameters.Add("recordId", recordId)
            TransmitObject.Parameters.Add("tableId", tableId)
            Dim ReceivedObject As Provider.Response = WebServiceProvider.Execute(Enums.Job.Note_HasNotes, TransmitObject)
            If ReceivedObject.ServerReturnedNull = True Then
                Return Nothing
            Else
                Return CType(ReceivedObject.ToString, Boolean)
            End If
        End Function

        ''' <summary>
        ''' Sends tableId and recordId under the lowercase keys tableid and recordid, along with
        ''' skipLogging, and parses the reply as a list of notes.
        ''' </summary>
        Public Overrides Function LoadList(ByVal tableId As Enums.TableId, ByVal recordId As Integer, skipLogging As Boolean) As GartaNiaObjectList(Of Model.Note)
            Dim TransmitObject As New Provider.Request
            TransmitObject.Parameters.Add("tableid", tableId)
            TransmitObject.Parameters.Add("recordid", recordId)
            TransmitObject.Parameters.Add("skipLogging", skipLogging)
            Dim ReceivedObject As Provider.Response = WebServiceProvider.Execute(Enums.Job.Note_LoadList, TransmitObject)
            If ReceivedObject.ServerReturnedNull = True Then
                Return Nothing
            Else
                Dim comments As New Model.GartaNiaObjectList(Of Model.Note)
                Return Model.GartaNiaObjectList(Of Model.Note).FromXmlString(Provider.Note, ReceivedObject.ToString)
            End If
        End Function

        ''' <summary>
        ''' Builds one note from the reply's XML element, or returns Nothing when the server
        ''' returned null.
        ''' </summary>
        Public Overrides Function LoadById(ByVal Id As Integer) As Model.Note
            Dim TransmitObject As New Provider.Request
            TransmitObject.Parameters.Add("id", Id)
            Dim ReceivedObject As Provider.Response = WebServiceProvider.Execute(Enums.Job.Note_LoadById, TransmitObject)
            If ReceivedObject.ServerReturnedNull = True Then
                Return Nothing
            Else
                Return Model.Note.FromXml(Provider, ReceivedObject.ToXmlElement)
            End If
        End Function

        Public Overrides Function GetCount(recordId As Integer, tableId As Enums.TableId, userId As Integer) As Integer
            Dim TransmitObject As New Provider.Request
            TransmitObject.Parameters.Add("recordId", recordId)
            TransmitObject.Parameters.Add("tableId", tableId)
            TransmitObject.Parameters.Add("userId", userId)
            Dim ReceivedObject As Provider.Response = WebServiceProvider.Execute(Enums.Job.Note_GetCount, TransmitObject)

            ' The reply is converted with CInt without a ServerReturnedNull test, so text that is
            ' not numeric raises InvalidCastException.
            Return CInt(ReceivedObject.ToString)
        End Function
    End Class
End Namespace
