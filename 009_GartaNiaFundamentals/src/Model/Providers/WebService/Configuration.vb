' Reads and saves configuration objects through the web service. Each call sends an empty or
' one-parameter Provider.Request with its own Job value, and the XML reply becomes a Configuration
' or a list of them. LoadClientConfiguration and LoadOfflineRootPath sit on top of LoadByType:
' each picks one setting from a specific configuration type and returns an empty string when
' nothing comes back. No method here consults the offline cache.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Configuration

Namespace Model.Providers.WebService
    Public Class Configuration
        Inherits Providers.Configuration.Configuration

        Public Sub New(ByVal ownerProvider As Provider)
            MyBase.New(ownerProvider)
        End Sub

        Public ReadOnly Property WebServiceProvider As Provider
            Get
                ' DirectCast throws InvalidCastException if the owner is not the web-service
                ' Provider.
                Return DirectCast(Provider, Provider)
            End Get
        End Property

        Public Overrides Function Save(ByVal config As Model.Configuration.Configuration) As Integer

            Dim request1 As New Provider.Request()
            request1.Parameters.Add("configuration", config.ToXmlString)
            Dim response = WebServiceProvider.Execute(Job.WebService_Configuration_Save, request1)

            ' -1 signals a null server reply; otherwise the reply text is converted to an integer
            ' with CInt.
            If response.ServerReturnedNull Then
                Return -1
            End If

            Return CInt(response.ToString())
        End Function

        Public Overrides Function LoadByType(ByVal configurationType As ConfigurationEnum) As Model.Configuration.Configuration
            Dim request1 As New Provider.Request()
            ' The enum is sent as its integer value.
            request1.Parameters.Add("type", CInt(configurationType))
            Dim response = WebServiceProvider.Execute(Job.WebService_Configuration_LoadConfigurationByType, request1)

            If response.ServerReturnedNull Then
                Return Nothing
            End If

            Return Model.Configuration.Configuration.FromXml(Provider, response.ToXmlElement)
        End Function

        Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.Configuration.Configuration)
            Dim request As New Provider.Request()
            Dim response = WebServiceProvider.Execute(Job.WebService_Configuration_LoadAll, request)

            If response.ServerReturnedNull Then
                Return Nothing
            End If

            Return GartaNiaObjectList(Of Model.Configuration.Configuration).FromXmlString(Provider.Configuration, response.ToString)
        End Function

        ''' <summary>
        ''' Differs from LoadAll only in the Job value sent; the parsing of the reply is identical.
        ''' </summary>
        Public Overrides Function LoadAllWithoutCashe() As GartaNiaObjectList(Of Model.Configuration.Configuration)
            Dim request As New Provider.Request()
            Dim response = WebServiceProvider.Execute(Job.WebService_Configuration_LoadAllWithoutSharedCasheObject, request)

            If response.ServerReturnedNull Then
                Return Nothing
            End If

            Return GartaNiaObjectList(Of Model.Configuration.Configuration).FromXmlString(Provider.Configuration, response.ToString)
        End Function

        Public Overrides Function LoadClientConfiguration() As String
            ' CType throws InvalidCastException if LoadByType returns a configuration of another
            ' class. A Nothing result passes through the cast and leads to the empty string below.
            Dim serverConfiguration = CType(LoadByType(ConfigurationEnum.WebServerConfiguration), WebServerConfiguration)
            If serverConfiguration IsNot Nothing Then
                Return serverConfiguration.ClientLocation
            End If
            Return ""
        End Function

        Public Overrides Function LoadOfflineRootPath() As String
            ' As above, a Nothing result from LoadByType passes through the cast and gives the
            ' empty string.
            Dim clientConfig = CType(LoadByType(ConfigurationEnum.ClientConfiguration), ClientConfiguration)
            If clientConfig IsNot Nothing Then
                Return clientConfig.OfflineRootFolder
            End If
            Return ""
        End Function
    End Class
End Namespace
