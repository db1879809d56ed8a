' Implements like operations on a record, which is identified by a record id and a TableId, as
' calls to a remote service. Each method puts RecordId and TableId, or id strings, into a
' Provider.Request and sends it with its own numeric code through WebServiceProvider.Execute.
' Count, Like and Unlike turn the reply text into an Integer with CInt, and Exists turns it into a
' Boolean with CBool. The list loaders return Nothing on a ServerReturnedNull reply and otherwise
' parse the reply text into a GartaNiaObjectList.
Option Explicit On
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.WebService.Web

    Public Class WebLike
        Inherits Providers.Web.WebLike

#Region " Construction "

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

#End Region ' Construction

#Region " Properties "

        Public ReadOnly Property WebServiceProvider() As Provider
            Get
                ' CType throws InvalidCastException if the base provider is not this service
                ' Provider type.
                Return CType(MyBase.Provider, Provider)
            End Get
        End Property

#End Region

#Region " Methods "

#Region " Public "

#Region " GetCountByRecord "

        ''' <summary>
        ''' Returns CInt of the reply text, e.g. "3" gives 3; there is no ServerReturnedNull check,
        ''' so a non-numeric reply makes CInt throw.
        ''' </summary>
        Public Overrides Function GetCountByRecord(recordId As Integer, tableId As TableId) As Integer
            Dim request As New Provider.Request
            request.Parameters.Add("RecordId", recordId)
            request.Parameters.Add("TableId", tableId)

            Dim response As Provider.Response = WebServiceProvider.Execute(10327005, request)

            Return CInt(response.ToString)
        End Function

#End Region ' GetCountByRecord

#Region " Like "

        ''' <summary>
        ''' The brackets are needed because Like is a Visual Basic keyword; the returned Integer is
        ''' the reply text converted with CInt, and its meaning is set by the service.
        ''' </summary>
        Public Overrides Function [Like](recordId As Integer, tableId As TableId) As Integer
            Dim request As New Provider.Request
            request.Parameters.Add("RecordId", recordId)
            request.Parameters.Add("TableId", tableId)

            Dim response As Provider.Response = WebServiceProvider.Execute(10327002, request)

            Return CInt(response.ToString)
        End Function

#End Region ' Like

#Region " LoadAll "

        ''' <summary>
        ''' Sends no parameters; returns Nothing on a null reply, otherwise the full reply text
        ''' becomes the list.
        ''' </summary>
        Public Overrides Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebLike)

            Dim request As New Provider.Request
            Dim response As Provider.Response = WebServiceProvider.Execute(10327004, request)

            If response.ServerReturnedNull Then

                Return Nothing

            Else

                Return GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebLike).FromXmlString(MyBase.Provider.WebLike, response.ToString)

            End If

        End Function

#End Region ' LoadAll

#Region " LoadByRecord "

        ''' <summary>
        ''' Uses the same RecordId and TableId keys as the count and like calls, but parses the
        ''' reply as a list.
        ''' </summary>
        Public Overrides Function LoadByRecord(recordId As Integer, tableId As TableId) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebLike)

            Dim request As New Provider.Request
            request.Parameters.Add("RecordId", recordId)
            request.Parameters.Add("TableId", tableId)

            Dim response As Provider.Response = WebServiceProvider.Execute(10327001, request)

            If response.ServerReturnedNull Then

                Return Nothing

            Else

                Return GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebLike).FromXmlString(MyBase.Provider.WebLike, response.ToString)

            End If

        End Function

#End Region ' LoadByRecord

#Region " Load Stream WebLikes "

        ''' <summary>
        ''' Both id lists are plain strings forwarded unparsed; the key is spelled Documentids with
        ''' a lower-case i, and keys are sent exactly as written.
        ''' </summary>
        Public Overrides Function LoadStreamWebLikes(documentids As String, webCommentIds As String) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebLike)
            Dim request As New Provider.Request
            request.Parameters.Add("Documentids", documentids)
            request.Parameters.Add("WebCommentIds", webCommentIds)

            Dim response As Provider.Response = WebServiceProvider.Execute(10327007, request)

            If response.ServerReturnedNull Then

                Return Nothing

            Else

                Return GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebLike).FromXmlString(MyBase.Provider.WebLike, response.ToString)

            End If

        End Function

#End Region ' Load Stream WebLikes

#Region " Unlike "

        ''' <summary>
        ''' Mirrors Like with a different code; CInt throws if the reply is not numeric.
        ''' </summary>
        Public Overrides Function Unlike(recordId As Integer, tableId As TableId) As Integer
            Dim request As New Provider.Request
            request.Parameters.Add("RecordId", recordId)
            request.Parameters.Add("TableId", tableId)

            Dim response As Provider.Response = WebServiceProvider.Execute(10327003, request)

            Return CInt(response.ToString)
        End Function

#End Region ' Unlike

#Region " Exists "

        ''' <summary>
        ''' CBool accepts "True"/"False" text and numeric text, so "0" gives False and "1" gives
        ''' True; any other text makes CBool throw.
        ''' </summary>
        Public Overrides Function Exists(recordId As Integer, tableId As TableId) As Boolean
            Dim request As New Provider.Request
            request.Parameters.Add("RecordId", recordId)
            request.Parameters.Add("TableId", tableId)

            Dim response As Provider.Response = WebServiceProvider.Execute(10327006, request)

            Return CBool(response.ToString)
        End Function

#End Region ' Exists

#End Region ' Public

#End Region ' Methods

    End Class

End Namespace
