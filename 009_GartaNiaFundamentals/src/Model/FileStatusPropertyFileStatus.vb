' Links one file status to one file status property, holding both ids and optionally the loaded
' objects. It keeps each id and object pair consistent whenever either side is assigned.
' Persistence goes through the provider's FileStatusPropertyFileStatus store, which FileStatus
' uses to fill its FileStatusProperties list and to find the status carrying a unique property.
' The XML form writes both ids and nests the related FileStatus and FileStatusProperty elements,
' which FromXml reads back.
Namespace Model

    Public Class FileStatusPropertyFileStatus
        Inherits GartaNia.Fundamentals.Model.GartaNiaObject


#Region " Constructors "

        Friend Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Shared Function Create(ByVal provider As Provider) As FileStatusPropertyFileStatus
            ' Unlike FileStatus.Create and FileStatusProperty.Create, this rejects a Nothing
            ' provider at once with ArgumentNullException.
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Dim returnObject As New FileStatusPropertyFileStatus(provider)
            Return returnObject
        End Function

#End Region

#Region "Fields"

        Private _FileStatusId As Integer
        Private _FileStatus As FileStatus

        Private _FileStatusPropertyId As Enums.FileStatusProperty
        Private _FileStatusProperty As FileStatusProperty

#End Region

        Public Overrides Sub Reload()

        End Sub

#Region "Properties"

        Public Property FileStatusId() As Integer
            Get
                Return _FileStatusId
            End Get
            Set(ByVal value As Integer)
                _FileStatusId = value
                ' Changing the id drops a cached FileStatus whose id differs, so the two never
                ' disagree. For example, with a status of id 5 attached, setting 7 clears
                ' FileStatus, while setting 5 keeps it.
                If Me.FileStatus IsNot Nothing AndAlso Me.FileStatus.FileStatusId <> value Then
                    Me.FileStatus = Nothing
                End If
            End Set
        End Property

        Public Property FileStatus() As FileStatus
            Get
                Return _FileStatus
            End Get
            Set(ByVal value As FileStatus)
                _FileStatus = value
                ' Assigning an object copies its id, so a status with id 9 sets FileStatusId to 9.
                ' Assigning Nothing clears the object but keeps the id.
                If value IsNot Nothing AndAlso _FileStatusId <> value.FileStatusId Then _FileStatusId = value.FileStatusId
            End Set
        End Property

        Public Property FileStatusPropertyId() As Enums.FileStatusProperty
            Get
                Return _FileStatusPropertyId
            End Get
            Set(ByVal value As Enums.FileStatusProperty)
                _FileStatusPropertyId = value
                ' The same rule as for FileStatusId applies: a cached property whose id differs
                ' from the new value is dropped.
                If _FileStatusProperty IsNot Nothing AndAlso _FileStatusProperty.FileStatusPropertyId <> value Then
                    _FileStatusProperty = Nothing
                End If
            End Set
        End Property

        Public Property FileStatusProperty() As FileStatusProperty
            Get
                Return _FileStatusProperty
            End Get
            Set(ByVal value As FileStatusProperty)
                _FileStatusProperty = value
                ' The object's Integer id is cast into the enum field. Assigning Nothing leaves
                ' the id unchanged.
                If value IsNot Nothing AndAlso _FileStatusPropertyId <> value.FileStatusPropertyId Then _FileStatusPropertyId = CType(value.FileStatusPropertyId, Enums.FileStatusProperty)
            End Set
        End Property

#End Region

#Region " XML "

        Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement

            Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)
            SetAttribute(currentElement, "fileStatusId", Me.FileStatusId)
            SetAttribute(currentElement, "fileStatusPropertyId", CInt(Me.FileStatusPropertyId))

            ' The nested objects are written only when set, through their named ToXml overloads,
            ' as fileStatus and fileStatusProperty children.
            If Me.FileStatus IsNot Nothing Then
                Me.FileStatus.ToXml(currentElement, "fileStatus")
            End If

            If Me.FileStatusProperty IsNot Nothing Then
                Me.FileStatusProperty.ToXml(currentElement, "fileStatusProperty")
            End If

            Return currentElement

        End Function

        Public Overloads Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As FileStatusPropertyFileStatus
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            If currentElement Is Nothing Then
                Return Nothing
            End If

            If currentElement.Name <> GetType(FileStatusPropertyFileStatus).Name Then
                Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(FileStatusPropertyFileStatus).Name, currentElement.Name))
            End If

            Dim returnObject As New FileStatusPropertyFileStatus(provider)
            ' The ids are set before the nested objects. A nested element with a different id
            ' therefore overrides the attribute through the object setters. An absent nested
            ' element comes back as Nothing and leaves the attribute's id in place.
            returnObject.FileStatusPropertyId = CType(GetInteger(currentElement, "fileStatusPropertyId"), Enums.FileStatusProperty)
            returnObject.FileStatusId = GetInteger(currentElement, "fileStatusId")

            ' Any exception while parsing the nested elements is caught and ignored, and the ids
            ' from the attributes stay. A failure in the fileStatus parse also skips the
            ' fileStatusProperty parse.
            Try
                returnObject.FileStatus = FileStatus.FromXml(provider, currentElement, "fileStatus")
                returnObject.FileStatusProperty = FileStatusProperty.FromXml(provider, currentElement, "fileStatusProperty")
            Catch ex As Exception
                'do nothing
            End Try

            Return returnObject
        End Function

#End Region

        Public Sub Save(ByVal provider As Provider, ByVal fileStatusPropertyId As Integer, ByVal fileStatusId As Integer)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            ' This instance method saves the pair given in its arguments, not this object's own
            ' FileStatusId and FileStatusPropertyId.
            provider.FileStatusPropertyFileStatus.Save(fileStatusPropertyId, fileStatusId)

        End Sub

        Public Shared Sub Delete(ByVal provider As Provider, ByVal fileStatusPropertyId As Integer, ByVal fileStatusId As Integer)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            provider.FileStatusPropertyFileStatus.Delete(fileStatusPropertyId, fileStatusId)
        End Sub

        Public Shared Function LoadByFileStatusPropertyId(ByVal provider As Provider, ByVal fileStatusPropertyId As Enums.FileStatusProperty) As GartaNiaObjectList(Of Model.FileStatusPropertyFileStatus)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.FileStatusPropertyFileStatus.LoadByFileStatusPropertyId(fileStatusPropertyId)
        End Function

        Public Shared Function LoadByFileStatus(ByVal provider As Provider, ByVal fileStatus As Model.FileStatus) As GartaNiaObjectList(Of Model.FileStatusPropertyFileStatus)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            ' A Nothing status returns Nothing without calling the provider. The
            ' FileStatus.FileStatusProperties getter goes to the provider store directly rather
            ' than through this method.
            If fileStatus Is Nothing Then
                Return Nothing
            End If

            Return provider.FileStatusPropertyFileStatus.LoadByFileStatus(fileStatus)

        End Function


        Public Shared Sub SaveListByFileStatus(ByVal provider As Provider, ByVal fileStatusId As Integer, ByVal fileStatusPropertyFileStatusList As GartaNiaObjectList(Of Model.FileStatusPropertyFileStatus))
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            ' The whole list for one status id is handed to the provider in a single call.
            provider.FileStatusPropertyFileStatus.SaveListByFileStatus(fileStatusId, fileStatusPropertyFileStatusList)
        End Sub

        Public Shared Function InUseByOtherFileStatus(ByVal provider As Provider, fileStatusPropertyId As Enums.FileStatusProperty, FileStatusId As Integer) As Boolean
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.FileStatusPropertyFileStatus.InUseByOtherFileStatus(fileStatusPropertyId, FileStatusId)
        End Function

        Public Shared Function LoadAll(ByVal provider As Provider) As GartaNiaObjectList(Of Model.FileStatusPropertyFileStatus)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.FileStatusPropertyFileStatus.LoadAll()
        End Function

        Public Overloads Function Clone() As FileStatusPropertyFileStatus

            ' This is a typed wrapper over the base clone. FileStatus.Clone uses it to copy each
            ' link when cloneLinkedObjects is True.
            Return DirectCast(MyBase.Clone(), FileStatusPropertyFileStatus)

        End Function

    End Class

End Namespace
