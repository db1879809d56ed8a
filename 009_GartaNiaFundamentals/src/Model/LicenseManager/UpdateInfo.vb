Imports System.Xml

Namespace Model.LicenseManager
    ''' <summary>
    ''' The class which contains Update info
    ''' </summary>
    Public Class UpdateInfo
        Inherits GartaNiaObject

        ''' <summary>
        ''' Creates a new instance of the UpdateInfo class.
        ''' </summary>
        Friend Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub


#Region " Class Property Declarations "
        ''' <summary>
        ''' Creates a new instance of the class UpdateInfo.
        ''' </summary>
        ''' <param name="provider">The provider instance.</param>
        Public Shared Function Create(provider As Provider) As UpdateInfo
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return New UpdateInfo(provider)
        End Function

        Private _Path As String

        Public Property Path() As String
            Get
                Return _Path
            End Get
            Set(value As String)
                _Path = value
            End Set
        End Property

        Private _Login As String

        Public Property Login() As String
            Get
                Return _Login
            End Get
            Set(value As String)
                _Login = value
            End Set
        End Property

        Private _Password As String

        Public Property Password() As String
            Get
                Return _Password
            End Get
            Set(value As String)
                _Password = value
            End Set
        End Property
#End Region

#Region "Methods required by SerializableObject class"
        ''' <summary>
        ''' Writes the current object to an XML element.
        ''' </summary>
        ''' <param name="parentElement">The parent XML element.</param>
        Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
            ' Only these three fields are written. Their attribute names must match FromXml.
            Dim currentElement As XmlElement = MyBase.ToXml(parentElement)

            SetAttribute(currentElement, "path", Me.Path)
            SetAttribute(currentElement, "login", Me.Login)
            SetAttribute(currentElement, "password", Me.Password)

            Return currentElement
        End Function


        ''' <summary>
        ''' Reads the current object from an XML element and returns an instance of the current class.
        ''' </summary>
        ''' <param name="currentElement">The XML element being read.</param>
        ''' <returns>The class UpdateInfo object read.</returns>
        Public Shared Function FromXml(provider As Provider, currentElement As XmlElement) As UpdateInfo
            ' The element name must equal "UpdateInfo", or ArgumentException is thrown.
            If currentElement.Name <> GetType(UpdateInfo).Name Then
                Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(UpdateInfo).Name, currentElement.Name))
            End If

            Dim instance As New UpdateInfo(provider)

            instance.Path = GetString(currentElement, "path")
            instance.Login = GetString(currentElement, "login")
            instance.Password = GetString(currentElement, "password")

            Return instance
        End Function

        ''' <summary>
        ''' Reads the current object from an XML string
        ''' </summary>
        ''' <param name="xmlString">The XML string to read from.</param>
        ''' <returns>The class UpdateInfo object read.</returns>
        Public Shared Function FromXmlString(provider As Provider, xmlString As String) As UpdateInfo
            ' Unlike Survey.FromXmlString, an empty or null string is not turned into Nothing.
            ' LoadXml throws on it.
            Dim xmlDoc As New XmlDocument()
            xmlDoc.LoadXml(xmlString)

            ' Only the wrapped layout is read: the first child element of a root "object". A bare
            ' UpdateInfo root does not match this path.
            Dim currentElement As XmlElement = TryCast(xmlDoc.SelectSingleNode("/object/*"), XmlElement)
            Return FromXml(provider, currentElement)
        End Function
#End Region

#Region "Load method"
        ''' <summary>
        ''' The load method
        ''' </summary>
        Public Shared Function LoadByVersion(provider As Provider, version As String, customerName As String) As UpdateInfo
            ' The version and customer name go to the provider as given, with no trimming or
            ' checks.
            If provider Is Nothing Then Throw New ArgumentNullException("LoadByVersion")
            Return provider.UpdateInfo.LoadByVersion(version, customerName)
        End Function

#End Region

#Region " Reload "

        Public Overrides Sub Reload()
        End Sub

#End Region


    End Class

End Namespace
