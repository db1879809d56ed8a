' Loads, saves and deletes Test objects by sending each operation as a remote job through the
' provider's Execute method. Each method fills a Provider.Request with named parameters. It then
' turns the response into a list with FromXmlString, a single object with FromXml, or an integer
' id.
Imports System.ServiceModel
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Providers.WebService

Namespace Model.Providers.WebService
    Public Class Test
        Inherits Model.Providers.Test
        Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub
        Public ReadOnly Property WebServiceProvider As Provider
            Get
                Return provider
            End Get
        End Property

        Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.Test)
            Dim request As New Provider.Request()

            ' Do request
            Dim response = WebServiceProvider.Execute(Job.Test_LoadAll, request)

            ' A null reply yields Nothing rather than an empty list.
            If response.ServerReturnedNull Then Return Nothing
            Dim objects As New GartaNiaObjectList(Of Model.Test)
            Return Model.GartaNiaObjectList(Of Model.Test).FromXmlString(Me.Provider.Test, response.ToString)
        End Function

        Public Overrides Function LoadById(testId As Integer) As Model.Test
            Dim request As New Provider.Request()
            request.Parameters.Add("testId", testId)

            ' Do request
            Dim response = WebServiceProvider.Execute(Job.Test_LoadById, request)
            ' A null reply returns Nothing before FromXml is reached.
            If response.ServerReturnedNull Then Return Nothing
            Return Model.Test.FromXml(Provider, response.ToXmlElement())
        End Function

        Public Overrides Sub Delete(testId As Integer)
            Dim request As New Provider.Request()
            request.Parameters.Add("testId", testId)

            WebServiceProvider.Execute(Job.Test_Delete, request)
        End Sub

        Public Overrides Function Save(Test As Model.Test) As Integer
            Dim request As New Provider.Request()
            request.Parameters.Add("test", Test.ToXmlString)

            ' Do request
            Dim response = WebServiceProvider.Execute(Job.Test_Save, request)
            ' Return Nothing in an Integer function yields 0, so a null reply comes back as id 0.
            If response.ServerReturnedNull Then Return Nothing

            ' The response text is converted implicitly to Integer, and non-numeric text throws
            ' InvalidCastException.
            Return response.ToString
        End Function
    End Class
End Namespace
