' Implements web-file data access as calls to a remote service. Each method fills a
' Provider.Request with named parameters and sends it with its own numeric code through
' WebServiceProvider.Execute. Five loaders take a loadData flag that is forwarded unchanged, while
' LoadByParent and LoadAll do not. A ServerReturnedNull reply makes each loader return Nothing.
' Otherwise single files come from WebFile.FromXml over the reply's XML element and lists come
' from GartaNiaObjectList.FromXmlString over the reply text, while Save and Delete skip the null
' check.
Option Explicit On


Namespace Model.Providers.WebService.Web

    Public Class WebFile
        Inherits Providers.Web.WebFile

        ''' <summary>
        ''' The base class receives the provider; each method here reaches it through
        ''' MyBase.Provider or WebServiceProvider.
        ''' </summary>
        Public Sub New(ByVal provider As GartaNia.Fundamentals.Model.Provider)
            MyBase.New(provider)
        End Sub

#Region " Properties "

        ''' <summary>
        ''' Gives the methods a typed handle on which Execute is called.
        ''' </summary>
        Public ReadOnly Property WebServiceProvider() As GartaNia.Fundamentals.Model.Providers.WebService.Provider
            Get
                Return CType(MyBase.Provider, GartaNia.Fundamentals.Model.Provider)
            End Get
        End Property

#End Region

#Region " Methods "

#Region " Public "

#Region " LoadById "

        ''' <summary>
        ''' Loads one file by id; loadData is sent alongside the id and is not acted on by this code
        ''' itself.
        ''' </summary>
        Public Overrides Function LoadById(ByVal webFileId As Integer, ByVal loadData As Boolean) As GartaNia.Fundamentals.Model.Web.WebFile

            Dim request As New Provider.Request()

            request.Parameters.Add("webFileId", webFileId)
            request.Parameters.Add("loadData", loadData)

            Dim response As Provider.Response = WebServiceProvider.Execute(10302001, request)

            ' A null reply returns Nothing before any parsing, so callers must check for Nothing.
            If response.ServerReturnedNull Then

                Return Nothing

            Else

                ' The rebuilt object gets MyBase.Provider, the same provider this instance was
                ' built with.
                Return GartaNia.Fundamentals.Model.Web.WebFile.FromXml(MyBase.Provider, response.ToXmlElement())

            End If

        End Function

#End Region 'LoadById

#Region " LoadByParent "

        ''' <summary>
        ''' Lists a parent's files; there is no loadData parameter here, so the request carries only
        ''' parentId.
        ''' </summary>
        Public Overrides Function LoadByParent(ByVal parentId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebFile)

            Dim request As New Provider.Request()

            request.Parameters.Add("parentId", parentId)

            Dim response As Provider.Response = WebServiceProvider.Execute(10302005, request)

            If response.ServerReturnedNull Then

                Return Nothing

            Else

                ' List parsing takes the provider's WebFile member and the whole reply text,
                ' unlike the single-record path, which takes the XML element.
                Return GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebFile).FromXmlString(MyBase.Provider.WebFile, response.ToString())

            End If

        End Function

#End Region ' LoadByParent

#Region " LoadByPath "

        ''' <summary>
        ''' The path string is forwarded unchanged; no normalization or empty check happens here.
        ''' </summary>
        Public Overrides Function LoadByPath(ByVal path As String, ByVal loadData As Boolean) As GartaNia.Fundamentals.Model.Web.WebFile

            Dim request As New Provider.Request()

            request.Parameters.Add("path", path)
            request.Parameters.Add("loadData", loadData)

            Dim response As Provider.Response = WebServiceProvider.Execute(10302007, request)

            If response.ServerReturnedNull Then

                Return Nothing

            Else

                Return GartaNia.Fundamentals.Model.Web.WebFile.FromXml(MyBase.Provider, response.ToXmlElement())

            End If

        End Function

#End Region 'LoadByPath

#Region " LoadByGuid "

        ''' <summary>
        ''' Same null-then-FromXml steps as LoadById, keyed by the Guid value and loadData.
        ''' </summary>
        Public Overrides Function LoadByGuid(ByVal webFileGuid As Guid, ByVal loadData As Boolean) As GartaNia.Fundamentals.Model.Web.WebFile

            Dim request As New Provider.Request()

            request.Parameters.Add("webFileGuid", webFileGuid)
            request.Parameters.Add("loadData", loadData)

            Dim response As Provider.Response = WebServiceProvider.Execute(10302008, request)

            If response.ServerReturnedNull Then

                Return Nothing

            Else

                Return GartaNia.Fundamentals.Model.Web.WebFile.FromXml(MyBase.Provider, response.ToXmlElement())

            End If

        End Function

#End Region 'LoadByGuid

#Region " LoadAll "

        ''' <summary>
        ''' No parameters are sent; a null reply returns Nothing, not an empty list.
        ''' </summary>
        Public Overrides Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebFile)

            Dim request As New Provider.Request()
            Dim response As Provider.Response = WebServiceProvider.Execute(10302004, request)

            If response.ServerReturnedNull Then

                Return Nothing

            Else

                Return GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebFile).FromXmlString(MyBase.Provider.WebFile, response.ToString)

            End If

        End Function

#End Region 'LoadAll

#Region " LoadDocumentStreamImagesByDocumentId "

        ''' <summary>
        ''' Same list path as LoadByParent, with documentId and loadData as parameters.
        ''' </summary>
        Public Overrides Function LoadDocumentStreamImagesByDocumentId(ByVal documentId As Integer, ByVal loadData As Boolean) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebFile)

            Dim request As New Provider.Request()

            request.Parameters.Add("documentId", documentId)
            request.Parameters.Add("loadData", loadData)

            Dim response As Provider.Response = WebServiceProvider.Execute(10302010, request)

            If response.ServerReturnedNull Then

                Return Nothing

            Else

                Return GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebFile).FromXmlString(MyBase.Provider.WebFile, response.ToString)

            End If

        End Function

#End Region ' LoadDocumentStreamImagesByDocumentId

#Region " LoadDocumentStreamImagesByDocumentIds "

        ''' <summary>
        ''' The ids arrive as one string that is forwarded unparsed; no splitting or validation is
        ''' done here.
        ''' </summary>
        Public Overrides Function LoadDocumentStreamImagesByDocumentIds(ByVal documentIds As String, ByVal loadData As Boolean) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebFile)

            Dim request As New Provider.Request()

            request.Parameters.Add("documentIds", documentIds)
            request.Parameters.Add("loadData", loadData)

            Dim response As Provider.Response = WebServiceProvider.Execute(10302011, request)

            If response.ServerReturnedNull Then

                Return Nothing

            Else

                Return GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebFile).FromXmlString(MyBase.Provider.WebFile, response.ToString)

            End If

        End Function

#End Region ' LoadDocumentStreamImagesByDocumentIds

#Region " Delete "

        ''' <summary>
        ''' Sends only the id and discards the reply, so the caller gets no confirmation.
        ''' </summary>
        Public Overrides Sub Delete(ByVal webFileId As Integer)

            Dim request As New Provider.Request()

            request.Parameters.Add("webFileId", webFileId)
            WebServiceProvider.Execute(10302003, request)

        End Sub

#End Region

#Region " Save "

        ''' <summary>
        ''' Sends the file as XML text and converts the reply with CInt, e.g. reply "128" returns
        ''' 128. A non-numeric reply makes CInt throw, and a Nothing argument fails at ToXmlString.
        ''' </summary>
        Public Overrides Function Save(ByVal WebFile As GartaNia.Fundamentals.Model.Web.WebFile) As Integer

            Dim request As New Provider.Request()

            request.Parameters.Add("webFile", WebFile.ToXmlString)

            Return CInt(WebServiceProvider.Execute(10302002, request).ToString)

        End Function

#End Region

#End Region ' Public

#End Region ' Methods
    End Class

End Namespace
