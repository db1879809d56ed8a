' Abstract provider for stored database connections. Subclasses implement lookup, saving, listing
' and deleting, plus testing a connection and running a query against one. The base only forwards
' its Provider and parses XML through the model's shared FromXml.
Imports GartaNia.Fundamentals.Model

Namespace Model.Providers.DatabaseConnection

    Public MustInherit Class DatabaseConnection
        Inherits ProviderBase(Of Model.DatabaseConnection.DatabaseConnection)

#Region "Public MustOverride"
        Public MustOverride Function LoadById(connectionId As Integer) As Model.DatabaseConnection.DatabaseConnection
        Public MustOverride Function Save(dbConnection As Model.DatabaseConnection.DatabaseConnection) As Integer
        Public MustOverride Function LoadAll() As GartaNiaObjectList(Of Model.DatabaseConnection.DatabaseConnection)
        Public MustOverride Sub Delete(connectionId As Integer)
        ''' <summary>
        ''' Tests connection to server (Host = server name and instance name like mssqlserver2008R2/instance). Returns message about testing result
        ''' </summary>
        Public MustOverride Function TestConnection(dbConnection As Model.DatabaseConnection.DatabaseConnection) As String
        ''' <summary>
        ''' Performs given query
        ''' </summary>
        Public MustOverride Function ExecuteQuery(dbConnection As Model.DatabaseConnection.DatabaseConnection, queryString As String, ResultColumnCount As Integer) As Model.DatabaseConnection.QueryResultItem
#End Region

#Region "Constructor"
        ''' <summary>
        ''' Passes the Provider to ProviderBase; FromXml reads it back through the Provider
        ''' property.
        ''' </summary>
        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Parses a connection element through the model's shared FromXml, handing it this
        ''' instance's Provider.
        ''' </summary>
        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As Model.DatabaseConnection.DatabaseConnection
            Return Model.DatabaseConnection.DatabaseConnection.FromXml(Provider, currentElement)
        End Function
#End Region

    End Class
End Namespace
