' Models a file status property, which is an id with a name and a unique flag, loaded and saved
' through the provider's FileStatusProperty store. Both ToXml forms write the same three
' attributes, and both FromXml forms read them back. One FromXml form checks the tag name; the
' other searches children by name. Two shared checks report whether a property is set on a file or
' on a given file status.
Namespace Model

    Public Class FileStatusProperty
        Inherits GartaNia.Fundamentals.Model.GartaNiaObject

#Region " Constructors "
        Friend Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Shared Function Create(ByVal provider As Provider) As FileStatusProperty
            Dim returnObject As New FileStatusProperty(provider)
            Return returnObject
        End Function
#End Region

#Region "Fields"

        Private _FileStatusPropertyId As Integer
        ''' <summary>
        ''' This is the upper bound for the name, but the name setter does not check the length.
        ''' </summary>
        Public Const FileStatusPropertyNameMaxLength As Integer = 100
        Private _FileStatusPropertyName As String

        Private _IsUniqueProperty As Boolean

#End Region

#Region "Properties"

        Public Property FileStatusPropertyId() As Integer
            Get
                Return _FileStatusPropertyId
            End Get
            Set(ByVal value As Integer)
                _FileStatusPropertyId = value
            End Set
        End Property

        Public Property FileStatusPropertyName() As String
            Get
                Return _FileStatusPropertyName
            End Get
            Set(ByVal value As String)
                _FileStatusPropertyName = value
            End Set
        End Property

        Public Property IsUniqueProperty() As Boolean
            Get
                Return _IsUniqueProperty
            End Get
            Set(ByVal value As Boolean)
                _IsUniqueProperty = value
            End Set
        End Property

#End Region

#Region " Methods "

        Public Shared Function LoadAll(ByVal provider As Provider) As GartaNiaObjectList(Of Model.FileStatusProperty)

            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.FileStatusProperty.LoadAll()


        End Function

        Public Shared Function LoadById(ByVal provider As Provider, ByVal FileStatusPropertyId As Enums.FileStatusProperty) As FileStatusProperty
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            ' The enum id must be positive; a value of 0 or below throws before the provider is
            ' called. A valid id is passed on as an Integer.
            If FileStatusPropertyId <= 0 Then
                Throw New ArgumentOutOfRangeException("FileStatusPropertyId", FileStatusPropertyId, "The parameter have a value above 0")
            End If

            Return provider.FileStatusProperty.LoadById(CInt(FileStatusPropertyId))

        End Function


        Public Sub Save()


            Me.Provider.FileStatusProperty.Save(Me)


        End Sub


#End Region

#Region " XML "

        Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement

            ' The base class creates the element and this adds the id, name and unique flag. The
            ' named overload below writes the same three attributes, so either output reads back
            ' through FromXml.
            Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)
            SetAttribute(currentElement, "fileStatusPropertyId", Me.FileStatusPropertyId)
            SetAttribute(currentElement, "fileStatusPropertyName", Me.FileStatusPropertyName)
            SetAttribute(currentElement, "isUniqueProperty", Me.IsUniqueProperty)

            Return currentElement

        End Function


        Public Overloads Sub ToXml(ByVal parentElement As System.Xml.XmlElement, name As String)

            ' FileStatusPropertyFileStatus.ToXml uses this overload with the name
            ' fileStatusProperty. The element is built here directly rather than by the base, so
            ' only these three attributes appear on it.
            Dim currentElement As System.Xml.XmlElement = parentElement.OwnerDocument.CreateElement(name)
            SetAttribute(currentElement, "fileStatusPropertyId", Me.FileStatusPropertyId)
            SetAttribute(currentElement, "fileStatusPropertyName", Me.FileStatusPropertyName)
            SetAttribute(currentElement, "isUniqueProperty", Me.IsUniqueProperty)
            parentElement.AppendChild(currentElement)

        End Sub


        Public Overloads Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As FileStatusProperty
            ' Only an element named FileStatusProperty is accepted, and all three attributes are
            ' then read without presence checks.
            If currentElement.Name <> GetType(FileStatusProperty).Name Then
                Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(FileStatusProperty).Name, currentElement.Name))
            End If

            Dim returnObject As New FileStatusProperty(provider)
            returnObject.FileStatusPropertyId = GetInteger(currentElement, "fileStatusPropertyId")
            returnObject.FileStatusPropertyName = GetString(currentElement, "fileStatusPropertyName")
            returnObject.IsUniqueProperty = GetBoolean(currentElement, "isUniqueProperty")
            Return returnObject
        End Function

        Public Overloads Shared Function FromXml(ByVal provider As Provider, ByVal parentElement As System.Xml.XmlElement, ByVal name As String) As FileStatusProperty
            If parentElement.HasChildNodes Then
                Dim child As Xml.XmlNode
                ' The first child element with the given name is parsed the same way, without a
                ' tag check. The result is Nothing when no child matches.
                For Each child In parentElement.ChildNodes
                    If child.Name = name Then
                        Dim currentElement As System.Xml.XmlElement = TryCast(child, System.Xml.XmlElement)
                        If currentElement IsNot Nothing Then
                            Dim returnObject As New FileStatusProperty(provider)
                            returnObject.FileStatusPropertyId = GetInteger(currentElement, "fileStatusPropertyId")
                            returnObject.FileStatusPropertyName = GetString(currentElement, "fileStatusPropertyName")
                            returnObject.IsUniqueProperty = GetBoolean(currentElement, "isUniqueProperty")
                            Return returnObject
                        End If
                    End If
                Next
            End If

            Return Nothing
        End Function

#End Region

        ''' <summary>
        ''' The override is empty, so Reload keeps the current values.
        ''' </summary>
        Public Overrides Sub Reload()

        End Sub

        Public Shared Function IsSetOnFile(provider As Provider, fileId As Integer, fileStatusProperty As Enums.FileStatusProperty) As Boolean
            Return provider.FileStatusProperty.IsSetOnFile(fileId, fileStatusProperty)
        End Function

        Public Shared Function IsSetOnFileStatus(provider As Provider, fileStatusId As Integer, fileStatusPropertyId As Enums.FileStatusProperty) As Boolean
            ' This is True exactly when the link store returns a row for this status and property
            ' pair. The enum is passed as its Integer value.
            Return provider.FileStatusPropertyFileStatus.Load(fileStatusId, CInt(fileStatusPropertyId)) IsNot Nothing
        End Function

    End Class

End Namespace
