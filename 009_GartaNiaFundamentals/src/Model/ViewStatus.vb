' Links a view to one status by id and can also carry the full View and status objects;
' View.Statuses reads those objects after loading them through LoadByView. The XML form nests the
' view under a child named view and the status under a child named status. Reading parses the view
' first, because its TableId decides whether the status is read as a DocumentStatus or a
' FileStatus. Saving, deleting and loading are passed to provider.ViewStatus.
Namespace Model
    Public Class ViewStatus
        Inherits GartaNiaObject
        Friend Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub
        Private _ViewId As Integer
        Public Property ViewId As Integer
            Get
                Return _ViewId
            End Get
            Set(value As Integer)
                _ViewId = value
            End Set
        End Property
        Private _StatusId As Integer
        Public Property StatusId As Integer
            Get
                Return _StatusId
            End Get
            Set(value As Integer)
                _StatusId = value
            End Set
        End Property
        Private _View As View
        Public Property View As View
            Get
                Return _View
            End Get
            Set(value As View)
                _View = value
            End Set
        End Property
        ''' <summary>
        ''' Typed as GartaNiaObject because the concrete class depends on View.TableId: FileStatus
        ''' for file views, DocumentStatus for document views.
        ''' </summary>
        Private _Status As GartaNiaObject
        Public Property Status As GartaNiaObject
            Get
                Return _Status
            End Get
            Set(value As GartaNiaObject)
                _Status = value
            End Set
        End Property
        ''' <summary>
        ''' Public entry point, since the constructor is Friend; it rejects a missing provider.
        ''' </summary>
        Public Shared Function Create(provider As Provider) As ViewStatus
            If (provider Is Nothing) Then Throw New ArgumentNullException("provider")
            Return New ViewStatus(provider)
        End Function
        Public Overrides Sub Reload()
        End Sub
        ''' <summary>
        ''' The status is written only when View is also set, and only for a Document or File
        ''' TableId. DirectCast throws if Status is not the class that TableId calls for.
        ''' </summary>
        Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim currentElement = MyBase.ToXml(parentElement)
            SetAttribute(currentElement, "viewId", Me.ViewId)
            SetAttribute(currentElement, "statusId", Me.StatusId)
            If (Not Me.View Is Nothing) Then Me.View.ToXml(currentElement, "view")
            If (Not Me.Status Is Nothing AndAlso (Not Me.View Is Nothing)) Then
                If (Me.View.TableId = Enums.TableId.Document) Then
                    DirectCast(Me.Status, DocumentStatus).ToXml(currentElement, "status")
                End If
                If (Me.View.TableId = Enums.TableId.File) Then
                    DirectCast(Me.Status, FileStatus).ToXml(currentElement, "status")
                End If
            End If
            Return currentElement
        End Function
        ''' <summary>
        ''' Gives the same output as the override, but under a tag chosen by the caller and appended
        ''' to parentElement. It pairs with the FromXml overload that takes a name.
        ''' </summary>
        Public Overloads Sub ToXml(parentElement As System.Xml.XmlElement, name As String)
            Dim currentElement As System.Xml.XmlElement = parentElement.OwnerDocument.CreateElement(name)
            SetAttribute(currentElement, "viewId", Me.ViewId)
            SetAttribute(currentElement, "statusId", Me.StatusId)
            If (Not Me.View Is Nothing) Then Me.View.ToXml(currentElement, "view")
            If (Not Me.Status Is Nothing AndAlso (Not Me.View Is Nothing)) Then
                If (Me.View.TableId = Enums.TableId.Document) Then
                    DirectCast(Me.Status, DocumentStatus).ToXml(currentElement, "status")
                End If
                If (Me.View.TableId = Enums.TableId.File) Then
                    DirectCast(Me.Status, FileStatus).ToXml(currentElement, "status")
                End If
            End If
            parentElement.AppendChild(currentElement)
        End Sub
        ''' <summary>
        ''' The element's tag must be ViewStatus, and provider is not checked here. When the view
        ''' child is missing, or its TableId is neither Document nor File, Status stays Nothing,
        ''' though StatusId is still read.
        ''' </summary>
        Public Shared Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As ViewStatus
            If (currentElement.Name <> GetType(ViewStatus).Name) Then Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.",
                                       GetType(ViewStatus).Name,
                                       currentElement.Name))
            Dim result As New ViewStatus(provider)
            result.ViewId = SerializableObject.GetInteger(currentElement, "viewId")
            result.StatusId = SerializableObject.GetInteger(currentElement, "statusId")
            result.View = Model.View.FromXml(provider, currentElement, "view")
            If (Not result.View Is Nothing AndAlso result.View.TableId = Enums.TableId.Document) Then
                result.Status = DocumentStatus.FromXml(provider, currentElement, "status")
            End If
            If (Not result.View Is Nothing AndAlso result.View.TableId = Enums.TableId.File) Then
                result.Status = FileStatus.FromXml(provider, currentElement, "status")
            End If
            Return result
        End Function
        ''' <summary>
        ''' Uses the first direct child element with the given name and returns Nothing if there is
        ''' none. For that element it follows the same steps as the other FromXml, apart from the
        ''' tag check.
        ''' </summary>
        Public Shared Function FromXml(provider As Provider, parentElement As System.Xml.XmlElement, name As String) As ViewStatus
            If parentElement.HasChildNodes Then
                Dim childNodes As System.Xml.XmlNodeList = parentElement.ChildNodes
                For Each childNode As System.Xml.XmlNode In childNodes
                    If (childNode.Name = name) Then
                        Dim element As System.Xml.XmlElement = TryCast(childNode, System.Xml.XmlElement)
                        If (Not element Is Nothing) Then
                            Dim result As New ViewStatus(provider)
                            result.ViewId = SerializableObject.GetInteger(element, "viewId")
                            result.StatusId = SerializableObject.GetInteger(element, "statusId")
                            result.View = Model.View.FromXml(provider, element, "view")
                            If (Not result.View Is Nothing AndAlso result.View.TableId = Enums.TableId.Document) Then
                                result.Status = DocumentStatus.FromXml(provider, element, "status")
                            End If
                            If (Not result.View Is Nothing AndAlso result.View.TableId = Enums.TableId.File) Then
                                result.Status = FileStatus.FromXml(provider, element, "status")
                            End If
                            Return result
                        End If
                    End If
                Next
            End If
            Return Nothing
        End Function
        ''' <summary>
        ''' Uses only its arguments, not this object's fields, so any instance can save any view and
        ''' status pair.
        ''' </summary>
        Public Sub Save(provider As Provider, viewId As Integer, documentStatusId As Integer)
            If (provider Is Nothing) Then Throw New ArgumentNullException("provider")
            provider.ViewStatus.Save(viewId, documentStatusId)
        End Sub
        Public Shared Sub Delete(provider As Provider, viewId As Integer, documentStatusId As Integer)
            If (provider Is Nothing) Then Throw New ArgumentNullException("provider")
            provider.ViewStatus.Delete(viewId, documentStatusId)
        End Sub
        ''' <summary>
        ''' The whole list for viewId goes to provider.ViewStatus.SaveListByView in a single call.
        ''' </summary>
        Public Shared Sub SaveListByView(provider As Provider, viewId As Integer, viewStatusList As GartaNiaObjectList(Of ViewStatus))
            If (provider Is Nothing) Then Throw New ArgumentNullException("provider")
            provider.ViewStatus.SaveListByView(viewId, viewStatusList)
        End Sub
        ''' <summary>
        ''' A missing view returns Nothing instead of throwing. View.Statuses treats Nothing as not
        ''' loaded and leaves its cache empty.
        ''' </summary>
        Public Shared Function LoadByView(provider As Provider, view As View) As GartaNiaObjectList(Of ViewStatus)
            If (provider Is Nothing) Then Throw New ArgumentNullException("provider")
            If (view Is Nothing) Then Return Nothing
            Return provider.ViewStatus.LoadByView(view)
        End Function
    End Class
End Namespace
