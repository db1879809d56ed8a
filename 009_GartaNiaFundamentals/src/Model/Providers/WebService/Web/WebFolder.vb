' Implements web-folder data access as calls to a remote service; each method sends a
' Provider.Request of named parameters with its own numeric code through
' WebServiceProvider.Execute. Loaders return Nothing on a ServerReturnedNull reply. Otherwise
' single folders come from WebFolder.FromXml over the reply's XML element and lists from
' GartaNiaObjectList.FromXmlString over the reply text. GetPathById returns the reply text as is,
' and Save and Delete send data without the null check.
Option Explicit On


Namespace Model.Providers.WebService.Web

    Public Class WebFolder
        Inherits Providers.Web.WebFolder

#Region " Construction "

        Public Sub New(ByVal provider As GartaNia.Fundamentals.Model.Provider)
            MyBase.New(provider)
        End Sub

#End Region ' Construction

#Region " Properties "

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
        ''' Loads one folder by id and rebuilds it with the same provider this instance holds.
        ''' </summary>
        Public Overrides Function LoadById(ByVal webFolderId As Integer) As GartaNia.Fundamentals.Model.Web.WebFolder

            Dim request As New Provider.Request()

            request.Parameters.Add("webFolderId", webFolderId)

            Dim response As Provider.Response = WebServiceProvider.Execute(10301001, request)

            If response.ServerReturnedNull Then

                Return Nothing

            Else

                Return GartaNia.Fundamentals.Model.Web.WebFolder.FromXml(MyBase.Provider, response.ToXmlElement())

            End If

        End Function

#End Region ' LoadById

#Region " LoadByGuid "

        ''' <summary>
        ''' Looks up a folder by Guid with the same null-then-FromXml steps as LoadById;
        ''' ToXmlElement without parentheses is the same call in Visual Basic.
        ''' </summary>
        Public Overrides Function LoadByGuid(ByVal webFolderGuid As Guid) As GartaNia.Fundamentals.Model.Web.WebFolder

            Dim request As New Provider.Request

            request.Parameters.Add("webFolderGuid", webFolderGuid)

            Dim response As Provider.Response = WebServiceProvider.Execute(10301009, request)

            If response.ServerReturnedNull Then

                Return Nothing

            Else

                Return GartaNia.Fundamentals.Model.Web.WebFolder.FromXml(MyBase.Provider, response.ToXmlElement)

            End If
        End Function

#End Region ' LoadByGuid

#Region " LoadByParent "

        ''' <summary>
        ''' Lists the child folders of parentId; a null reply returns Nothing rather than an empty
        ''' list.
        ''' </summary>
        Public Overrides Function LoadByParent(ByVal parentId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebFolder)

            Dim request As New Provider.Request()

            request.Parameters.Add("parentId", parentId)

            Dim response As Provider.Response = WebServiceProvider.Execute(10301005, request)

            If response.ServerReturnedNull Then

                Return Nothing

            Else

                Return GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebFolder).FromXmlString(MyBase.Provider.WebFolder, response.ToString())

            End If

        End Function

#End Region ' LoadByParent

#Region " LoadByPath "

        ''' <summary>
        ''' The path is forwarded unchanged, with no trimming or empty check here.
        ''' </summary>
        Public Overrides Function LoadByPath(ByVal path As String) As GartaNia.Fundamentals.Model.Web.WebFolder

            Dim request As New Provider.Request()

            request.Parameters.Add("path", path)

            Dim response As Provider.Response = WebServiceProvider.Execute(10301007, request)

            If response.ServerReturnedNull Then

                Return Nothing

            Else

                Return GartaNia.Fundamentals.Model.Web.WebFolder.FromXml(MyBase.Provider, response.ToXmlElement())

            End If

        End Function

#End Region ' LoadByPath

#Region " GetPathById "

        ''' <summary>
        ''' Returns Response.ToString directly with no ServerReturnedNull check, so whatever text
        ''' the reply yields reaches the caller as the path.
        ''' </summary>
        Public Overrides Function GetPathById(ByVal webFolderId As Integer) As String

            Dim request As New Provider.Request()

            request.Parameters.Add("webFolderId", webFolderId)

            Dim response As Provider.Response = WebServiceProvider.Execute(10301008, request)

            Return response.ToString

        End Function

#End Region ' GetPathById

#Region " LoadAll "

        ''' <summary>
        ''' Sends no parameters; the whole reply text is parsed into the list.
        ''' </summary>
        Public Overrides Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebFolder)

            Dim request As New Provider.Request()
            Dim response As Provider.Response = WebServiceProvider.Execute(10301004, request)

            If response.ServerReturnedNull Then

                Return Nothing

            Else

                Return GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebFolder).FromXmlString(MyBase.Provider.WebFolder, response.ToString)

            End If

        End Function

#End Region ' LoadAll

#Region " Delete "

        ''' <summary>
        ''' The reply is discarded, so nothing tells the caller whether the folder existed.
        ''' </summary>
        Public Overrides Sub Delete(ByVal webFolderId As Integer)

            Dim request As New Provider.Request()

            request.Parameters.Add("webFolderId", webFolderId)
            WebServiceProvider.Execute(10301003, request)

        End Sub

#End Region ' Delete

#Region " Save "

        ''' <summary>
        ''' Returns the reply converted with CInt, e.g. "9" gives 9; non-numeric text makes CInt
        ''' throw, and there is no null check.
        ''' </summary>
        Public Overrides Function Save(ByVal WebFolder As GartaNia.Fundamentals.Model.Web.WebFolder) As Integer

            Dim request As New Provider.Request()

            ' The folder travels as its XML string, so only what ToXmlString writes reaches the
            ' service.
            request.Parameters.Add("webFolder", WebFolder.ToXmlString())

            Return CInt(WebServiceProvider.Execute(10301002, request).ToString)

        End Function

#End Region ' Save

#End Region ' Public

#End Region ' Methods

    End Class

End Namespace
