' Implements comment-attachment data access as calls to a remote service. Each method builds a
' Provider.Request, adds its arguments as named parameters, and passes the request with its own
' numeric code to WebServiceProvider.Execute. Loaders check ServerReturnedNull first and return
' Nothing in that case. Otherwise a single record is rebuilt with WebCommentAttachment.FromXml
' from the reply's XML element, and a list is built with GartaNiaObjectList.FromXmlString from the
' reply text. Save and Delete send their data without that check.
Option Explicit On


Namespace Model.Providers.WebService.Web

    Public Class WebCommentAttachment
        Inherits Providers.Web.WebCommentAttachment

#Region " Construction "

        ''' <summary>
        ''' Hands the provider to the base class; every method below reads it back through
        ''' MyBase.Provider or WebServiceProvider.
        ''' </summary>
        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

#End Region ' Construction

#Region " Properties "

        ''' <summary>
        ''' Casts the base provider to the service Provider type so Execute can be called on it;
        ''' CType throws InvalidCastException if the held provider is some other type.
        ''' </summary>
        Public ReadOnly Property WebServiceProvider() As Provider
            Get
                Return CType(MyBase.Provider, Provider)
            End Get
        End Property

#End Region

#Region " Methods "

#Region " Public "

#Region " LoadById "

        ''' <summary>
        ''' Looks up one attachment by id; a null reply gives Nothing, otherwise the reply's XML
        ''' element becomes a model object tied to the same provider.
        ''' </summary>
        Public Overrides Function LoadById(ByVal webCommentAttachmentId As Integer) As GartaNia.Fundamentals.Model.Web.WebCommentAttachment

            Dim request As New Provider.Request

            ' Parameter keys are plain strings, so a spelling change here alters the request with
            ' no compile-time error.
            request.Parameters.Add("WebCommentAttachmentId", webCommentAttachmentId)

            ' Each method in this class passes a different code to Execute; the code is what
            ' separates one call from another.
            Dim response As Provider.Response = WebServiceProvider.Execute(10321001, request)

            ' This check runs before any parsing, so FromXml only runs when the server sent a
            ' value.
            If response.ServerReturnedNull Then

                Return Nothing

            Else

                ' Single records use ToXmlElement and get the provider itself, whereas the list
                ' loaders below parse the reply text and get the provider's WebCommentAttachment
                ' member.
                Return GartaNia.Fundamentals.Model.Web.WebCommentAttachment.FromXml(MyBase.Provider, response.ToXmlElement())

            End If

        End Function

#End Region ' LoadById

#Region " LoadAll "

        ''' <summary>
        ''' Takes no filter, so the request carries no parameters; a null reply returns Nothing
        ''' rather than an empty list, so callers must test for Nothing.
        ''' </summary>
        Public Overrides Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebCommentAttachment)

            Dim request As New Provider.Request

            Dim response As Provider.Response = WebServiceProvider.Execute(10321004, request)

            If response.ServerReturnedNull Then

                Return Nothing

            Else

                Return GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebCommentAttachment).FromXmlString(MyBase.Provider.WebCommentAttachment, response.ToString)

            End If

        End Function

#End Region ' LoadAll

#Region " Load Old "

        ''' <summary>
        ''' Same shape as LoadAll with a different code and no parameters; which records count as
        ''' old is decided by the service, not here.
        ''' </summary>
        Public Overrides Function LoadOld() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebCommentAttachment)

            Dim request As New Provider.Request

            Dim response As Provider.Response = WebServiceProvider.Execute(10321010, request)

            If response.ServerReturnedNull Then

                Return Nothing

            Else

                Return GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebCommentAttachment).FromXmlString(MyBase.Provider.WebCommentAttachment, response.ToString)

            End If

        End Function

#End Region ' Load Old

#Region " Delete "

        ''' <summary>
        ''' Sends the id and discards the reply, so the caller gets no result and no sign of whether
        ''' a row existed.
        ''' </summary>
        Public Overrides Sub Delete(ByVal webCommentAttachmentId As Integer)

            Dim request As New Provider.Request

            request.Parameters.Add("WebCommentAttachmentId", webCommentAttachmentId)

            WebServiceProvider.Execute(10321003, request)

        End Sub

#End Region ' Delete

#Region " Save "

        ''' <summary>
        ''' Serializes the attachment with ToXmlString and returns the reply converted by CInt, e.g.
        ''' reply text "57" yields 57. Non-numeric reply text makes CInt throw, there is no
        ''' ServerReturnedNull check, and a Nothing argument fails at ToXmlString.
        ''' </summary>
        Public Overrides Function Save(webCommentAttachment As GartaNia.Fundamentals.Model.Web.WebCommentAttachment, skipLastEdited As Boolean) As Integer

            Dim request As New Provider.Request

            request.Parameters.Add("WebCommentAttachment", webCommentAttachment.ToXmlString)
            ' The flag is forwarded unchanged; this method does nothing else with it.
            request.Parameters.Add("SkipLastEdited", skipLastEdited)

            Return CInt(WebServiceProvider.Execute(10321002, request).ToString)

        End Function

#End Region ' Save

#Region " LoadByRecordId "

        ''' <summary>
        ''' Filters by record id and NodeType; the keys here are lower-case recordId and recordType,
        ''' unlike the PascalCase keys elsewhere in this class, and they are sent exactly as
        ''' written.
        ''' </summary>
        Public Overrides Function LoadByRecordId(ByVal recordId As Integer, ByVal recordType As GartaNia.Fundamentals.Enums.NodeType) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebCommentAttachment)

            Dim request As New Provider.Request

            request.Parameters.Add("recordId", recordId)
            request.Parameters.Add("recordType", recordType)

            Dim response As Provider.Response = WebServiceProvider.Execute(10321009, request)

            If response.ServerReturnedNull Then

                Return Nothing

            Else

                Return GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebCommentAttachment).FromXmlString(MyBase.Provider.WebCommentAttachment, response.ToString)

            End If

        End Function

#End Region ' LoadByRecordId

#Region " LoadByCommentId "

        Public Overrides Function LoadByCommentId(ByVal webCommentId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebCommentAttachment)

            Dim request As New Provider.Request

            request.Parameters.Add("WebCommentId", webCommentId)

            Dim response As Provider.Response = WebServiceProvider.Execute(10321005, request)

            If response.ServerReturnedNull Then

                Return Nothing

            Else

                Return GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebCommentAttachment).FromXmlString(MyBase.Provider.WebCommentAttachment, response.ToString)

            End If

        End Function

#End Region ' LoadByCommentId

#Region " LoadByWebCommentIds "

        ''' <summary>
        ''' The ids arrive as one string that is forwarded untouched; this method neither splits nor
        ''' validates it.
        ''' </summary>
        Public Overrides Function LoadByWebCommentIds(ByVal webCommentIds As String) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebCommentAttachment)

            Dim request As New Provider.Request

            request.Parameters.Add("WebCommentIds", webCommentIds)

            Dim response As Provider.Response = WebServiceProvider.Execute(10321006, request)

            If response.ServerReturnedNull Then

                Return Nothing

            Else

                Return GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebCommentAttachment).FromXmlString(MyBase.Provider.WebCommentAttachment, response.ToString)

            End If

        End Function

#End Region ' LoadByWebCommentIds

#Region " LoadDocumentStreamImagesByDocumentIds "

        ''' <summary>
        ''' Like LoadByWebCommentIds, the id list is one unparsed string, and the result is still a
        ''' list of comment attachments or Nothing.
        ''' </summary>
        Public Overrides Function LoadDocumentStreamImagesByDocumentIds(ByVal documentIds As String) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebCommentAttachment)

            Dim request As New Provider.Request

            request.Parameters.Add("DocumentIds", documentIds)

            Dim response As Provider.Response = WebServiceProvider.Execute(10321007, request)

            If response.ServerReturnedNull Then

                Return Nothing

            Else

                Return GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebCommentAttachment).FromXmlString(MyBase.Provider.WebCommentAttachment, response.ToString)

            End If

        End Function

#End Region ' LoadDocumentStreamImagesByDocumentIds

#Region " LoadDocumentStreamImagesByDocumentId "

        ''' <summary>
        ''' Single-id counterpart of the method above: it sends DocumentId as an Integer and still
        ''' returns a list, or Nothing on a null reply.
        ''' </summary>
        Public Overrides Function LoadDocumentStreamImagesByDocumentId(ByVal documentId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebCommentAttachment)

            Dim request As New Provider.Request

            request.Parameters.Add("DocumentId", documentId)

            Dim response As Provider.Response = WebServiceProvider.Execute(10321008, request)

            If response.ServerReturnedNull Then

                Return Nothing

            Else

                Return GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebCommentAttachment).FromXmlString(MyBase.Provider.WebCommentAttachment, response.ToString)

            End If

        End Function

#End Region ' LoadDocumentStreamImagesByDocumentId

#End Region ' Public

#End Region ' Methods

    End Class

End Namespace
