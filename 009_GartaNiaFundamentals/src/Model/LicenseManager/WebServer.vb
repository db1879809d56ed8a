' Represents a web server entry that belongs to a customer, with an id and a name. It sends
' loading, saving, deleting and name checks to the WebServer part of a Provider. Shared methods
' take the provider as an argument, while Save and the instance Delete use the object's own
' provider.
Imports System
Imports Microsoft.VisualBasic

Namespace Model.LicenseManager

    ''' <summary>
    ''' Generated entity class for the table 'WebServer'
    ''' </summary>
    Public Class WebServer
        Inherits GartaNiaObject

        ''' <summary>
        ''' Creates a new instance of the WebServer class.
        ''' </summary>
        Friend Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

#Region " Class Property Declarations "

        Private _WebServerId As Integer

        Public Property WebServerId() As Integer
            Get
                Return _WebServerId
            End Get
            Set(value As Integer)
                _WebServerId = value
            End Set
        End Property

        Private _CustomerId As Integer

        Public Property CustomerId() As Integer
            Get
                Return _CustomerId
            End Get
            Set(value As Integer)
                _CustomerId = value
            End Set
        End Property

        ''' <summary>
        ''' WebServerNameMaxLength is not applied by this class.
        ''' </summary>
        Public Const WebServerNameMaxLength As Integer = 50

        Private _WebServerName As String

        Public Property WebServerName() As String
            Get
                Return _WebServerName
            End Get
            Set(value As String)
                _WebServerName = value
            End Set
        End Property

#End Region

#Region " LoadBy... "

        Public Shared Function LoadById(provider As Provider, webServerId As Integer) As WebServer
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebServer.LoadById(webServerId)
        End Function

        Public Shared Function LoadByCustomerId(provider As Provider, customerId As Integer) As GartaNiaObjectList(Of WebServer)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            ' Returns a list rather than one object, so a customer id can match several entries.
            Return provider.WebServer.LoadByCustomerId(customerId)
        End Function

#End Region

#Region " Save "

        ''' <summary>
        ''' Saves the object to the database.
        ''' </summary>
        Public Function Save() As Integer
            ' The provider's result is returned but is not copied into WebServerId.
            Return Me.Provider.WebServer.Save(Me)
        End Function

#End Region

#Region " Delete "

        ''' <summary>
        ''' Deletes the object from the database.
        ''' </summary>
        Public Sub Delete()
            ' Deletes by WebServerId, so that property must already hold the stored key.
            Me.Provider.WebServer.Delete(Me.WebServerId)
        End Sub

        ''' <summary>
        ''' Deletes an object from the database.
        ''' </summary>
        ''' <param name="webServerId">The WebServerId key property of the object to be deleted.</param>
        Public Shared Sub Delete(provider As Provider, webServerId As Integer)
            provider.WebServer.Delete(webServerId)
        End Sub

#End Region

#Region " Reload "

        ''' <summary>
        ''' Empty override; Reload changes nothing.
        ''' </summary>
        Public Overrides Sub Reload()
        End Sub

#End Region

#Region " Create method "
        ''' <summary>
        ''' Creates a new instance of the WebServer class.
        ''' </summary>
        Public Shared Function Create(provider As Provider) As WebServer
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return New WebServer(provider)
        End Function

#End Region

#Region " IsExist "

        Public Shared Function CheckName(provider As Provider, webServerId As Integer, webServerName As String) As Boolean
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            ' Both the id and the name go to the provider, and its Boolean answer is returned
            ' unchanged.
            Return provider.WebServer.CheckName(webServerId, webServerName)
        End Function

#End Region

    End Class

End Namespace
