' Implements web-menu-design data access as calls to a remote service; each method sends a
' Provider.Request of named parameters with its own numeric code through
' WebServiceProvider.Execute. Loaders return Nothing on a ServerReturnedNull reply. Otherwise a
' single design comes from WebMenuDesign.FromXml over the reply's XML element and lists come from
' GartaNiaObjectList.FromXmlString over the reply text. CheckName reads the reply as a Boolean and
' Save reads it as an Integer.
Namespace Model.Providers.WebService.Web

    Public Class WebMenuDesign
        Inherits Providers.Web.WebMenuDesign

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

#Region " CheckName "

        ''' <summary>
        ''' Sends id and name and reads the reply with CBool; returning Nothing from a Boolean
        ''' function yields False, so a null reply and a False reply look the same to the caller.
        ''' </summary>
        Public Overrides Function CheckName(ByVal id As Integer, ByVal name As String) As Boolean

            Dim request As New Provider.Request()

            request.Parameters.Add("id", id)
            request.Parameters.Add("name", name)

            Dim response As Provider.Response = WebServiceProvider.Execute(10322005, request)

            If response.ServerReturnedNull Then

                Return Nothing

            Else

                Return CBool(response.ToString)

            End If

        End Function

#End Region ' CheckName

#Region " LoadById "

        ''' <summary>
        ''' checkInUse is forwarded with the id; this code does not act on it itself.
        ''' </summary>
        Public Overrides Function LoadById(ByVal webMenuDesignId As Integer, ByVal checkInUse As Boolean) As GartaNia.Fundamentals.Model.Web.WebMenuDesign

            Dim request As New Provider.Request()

            request.Parameters.Add("webMenuDesignId", webMenuDesignId)
            request.Parameters.Add("checkInUse", checkInUse)

            Dim response As Provider.Response = WebServiceProvider.Execute(10322001, request)

            If response.ServerReturnedNull Then

                Return Nothing

            Else

                Return GartaNia.Fundamentals.Model.Web.WebMenuDesign.FromXml(MyBase.Provider, response.ToXmlElement())

            End If

        End Function

#End Region ' LoadById

#Region " LoadAll "

        ''' <summary>
        ''' Sends no parameters; a null reply gives Nothing rather than an empty list.
        ''' </summary>
        Public Overrides Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebMenuDesign)

            Dim request As New Provider.Request()
            Dim response As Provider.Response = WebServiceProvider.Execute(10322004, request)

            If response.ServerReturnedNull Then

                Return Nothing

            Else

                Return GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebMenuDesign).FromXmlString(MyBase.Provider.WebMenuDesign, response.ToString)

            End If

        End Function

#End Region ' LoadAll

#Region " Delete "

        ''' <summary>
        ''' The key here is WebMenuDesignId but it is webMenuDesignId in LoadById and
        ''' LoadBranchById; keys are sent exactly as written, and the reply is discarded.
        ''' </summary>
        Public Overrides Sub Delete(ByVal WebMenuDesignId As Integer)

            Dim request As New Provider.Request()

            request.Parameters.Add("WebMenuDesignId", WebMenuDesignId)
            WebServiceProvider.Execute(10322003, request)

        End Sub

#End Region ' Delete

#Region " Save "

        ''' <summary>
        ''' Returns the reply converted by CInt, e.g. "15" gives 15; non-numeric text makes CInt
        ''' throw, and a Nothing argument fails at ToXmlString.
        ''' </summary>
        Public Overrides Function Save(ByVal WebMenuDesign As GartaNia.Fundamentals.Model.Web.WebMenuDesign) As Integer

            Dim request As New Provider.Request()

            request.Parameters.Add("WebMenuDesign", WebMenuDesign.ToXmlString)

            Return CInt(WebServiceProvider.Execute(10322002, request).ToString)

        End Function

#End Region ' Save

#Region " LoadBranchById "

        ''' <summary>
        ''' Takes the same two parameters as LoadById but returns a list parsed from the reply text,
        ''' or Nothing on a null reply.
        ''' </summary>
        Public Overrides Function LoadBranchById(ByVal webMenuDesignId As Integer, ByVal checkInUse As Boolean) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebMenuDesign)

            Dim request As New Provider.Request()

            request.Parameters.Add("webMenuDesignId", webMenuDesignId)
            request.Parameters.Add("checkInUse", checkInUse)

            Dim response As Provider.Response = WebServiceProvider.Execute(10322006, request)

            If response.ServerReturnedNull Then

                Return Nothing

            Else

                Return GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebMenuDesign).FromXmlString(MyBase.Provider.WebMenuDesign, response.ToString)

            End If

        End Function

#End Region ' LoadBranchById

#End Region ' Public

#End Region ' Methods

    End Class

End Namespace
