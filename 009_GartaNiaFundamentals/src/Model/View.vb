' Represents a named view that filters file or document nodes by status. Its fields are read from
' and written to XML attributes, and saving, deleting and loading are passed to provider.View. The
' status list is fetched lazily through ViewStatus.LoadByView and then cached. AllowedByView uses
' that list to walk a node tree upward until it reaches a node the view lets through. A view with
' ViewId 0, as left by Create or the constructor, passes files of any status in AllowedByView and
' GetFileAllowedByView.
Imports GartaNia.Fundamentals.Model.Nodes
Imports GartaNia.Fundamentals.Enums
Namespace Model
    Public Class View
        Inherits GartaNiaObject
        ''' <summary>
        ''' Selects which views LoadAll asks provider.View for. LoadFile and LoadDocument reuse the
        ''' TableId values, so they line up with a view's TableId.
        ''' </summary>
        Public Enum TypeLoadAll
            LoadAll = 0
            LoadFile = Enums.TableId.File
            LoadDocument = Enums.TableId.Document
            ' Further members that callers use, numbered after the last value in order of first use.
            OnlyDefaultOrShared = 3
        End Enum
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
        ''' <summary>
        ''' The Name setter does not check this limit.
        ''' </summary>
        Public Const NameMaxLength As Integer = 50
        Private _Name As String
        Public Property Name As String
            Get
                Return _Name
            End Get
            Set(value As String)
                _Name = value
            End Set
        End Property
        ''' <summary>
        ''' Nothing here means the title has not been looked up yet.
        ''' </summary>
        Private _Title As String = Nothing
        Public ReadOnly Property Title As String
            Get
                ' The label is looked up once and cached, so a later change to Name does not
                ' change Title. If GetLabel returns Nothing, the lookup runs again on the next
                ' read.
                If (_Title Is Nothing) Then
                    _Title = Fundamentals.Label.GetLabel(Name, Provider)
                End If
                Return _Title
            End Get
        End Property
        Private _TableId As TableId
        Public Property TableId As TableId
            Get
                Return _TableId
            End Get
            Set(value As TableId)
                _TableId = value
            End Set
        End Property
        Private _Statuses As GartaNiaObjectList(Of GartaNiaObject)
        Public Property Statuses As GartaNiaObjectList(Of GartaNiaObject)
            Get
                ' The list is loaded on first read and cached. If LoadByView returns Nothing, the
                ' field stays Nothing and the load is tried again on the next read.
                If (_Statuses Is Nothing) Then
                    Dim vmList As GartaNiaObjectList(Of ViewStatus) = ViewStatus.LoadByView(Provider, Me)
                    If (Not vmList Is Nothing) Then
                        ' Each status is cast by the view's TableId, so a file view yields
                        ' FileStatus items and a document view yields DocumentStatus items. Any
                        ' other TableId gives an empty list, and the cache is not cleared when
                        ' TableId changes later.
                        _Statuses = New GartaNiaObjectList(Of GartaNiaObject)
                        For Each vm As ViewStatus In vmList
                            If (Me.TableId = Enums.TableId.File) Then
                                _Statuses.Add(DirectCast(vm.Status, FileStatus))
                            ElseIf (Me.TableId = Enums.TableId.Document) Then
                                _Statuses.Add(DirectCast(vm.Status, DocumentStatus))
                            End If
                        Next
                    End If
                End If
                Return _Statuses
            End Get
            Set(value As GartaNiaObjectList(Of GartaNiaObject))
                _Statuses = value
            End Set
        End Property
        Private _Sort As Integer
        Public Property Sort As Integer
            Get
                Return _Sort
            End Get
            Set(value As Integer)
                _Sort = value
            End Set
        End Property
        ''' <summary>
        ''' Reads a view from an element whose tag must be View. The four fields come from the same
        ''' attribute names that ToXml writes.
        ''' </summary>
        Public Shared Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As View
            If (provider Is Nothing) Then Throw New ArgumentNullException("provider")
            If (currentElement.Name <> GetType(View).Name) Then Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.",
                                       GetType(View).Name,
                                       currentElement.Name))
            Return New View(provider) With {
                .ViewId = SerializableObject.GetInteger(currentElement, "viewId"),
                .Name = SerializableObject.GetString(currentElement, "name"),
                .TableId = CType(SerializableObject.GetInteger(currentElement, "tableId"), TableId),
                .Sort = SerializableObject.GetInteger(currentElement, "sort")
            }
        End Function
        ''' <summary>
        ''' Builds a view from the first direct child element whose name matches, as the counterpart
        ''' of the ToXml overload that takes a name. Non-element children are skipped, and Nothing
        ''' is returned when no child matches. Unlike the other overload, it checks neither the tag
        ''' nor provider.
        ''' </summary>
        Public Shared Function FromXml(provider As Provider, parentElement As System.Xml.XmlElement, name As String) As View
            If parentElement.HasChildNodes Then
                Dim childNodes As System.Xml.XmlNodeList = parentElement.ChildNodes
                For Each childNode As System.Xml.XmlNode In childNodes
                    If (childNode.Name = name) Then
                        Dim element As System.Xml.XmlElement = TryCast(childNode, System.Xml.XmlElement)
                        If (Not element Is Nothing) Then
                            Return New View(provider) With {
                                .ViewId = SerializableObject.GetInteger(element, "viewId"),
                                .Name = SerializableObject.GetString(element, "name"),
                                .TableId = CType(SerializableObject.GetInteger(element, "tableId"), TableId),
                                .Sort = SerializableObject.GetInteger(element, "sort")
                            }
                        End If
                    End If
                Next
            End If
            Return Nothing
        End Function
        ''' <summary>
        ''' The base call supplies the element, and the attributes match what FromXml reads. TableId
        ''' is written as its integer value.
        ''' </summary>
        Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim currentElement = MyBase.ToXml(parentElement)
            SetAttribute(currentElement, "viewId", Me.ViewId)
            SetAttribute(currentElement, "name", Me.Name)
            SetAttribute(currentElement, "tableId", CInt(Me.TableId))
            SetAttribute(currentElement, "sort", Me.Sort)
            Return currentElement
        End Function
        ''' <summary>
        ''' Writes the same attributes under a tag chosen by the caller and appends the element to
        ''' parentElement. This lets a view be nested inside another object's element, as ViewStatus
        ''' does under view.
        ''' </summary>
        Public Overloads Sub ToXml(parentElement As System.Xml.XmlElement, name As String)
            Dim currentElement As System.Xml.XmlElement = parentElement.OwnerDocument.CreateElement(name)
            SetAttribute(currentElement, "viewId", Me.ViewId)
            SetAttribute(currentElement, "name", Me.Name)
            SetAttribute(currentElement, "tableId", CInt(Me.TableId))
            SetAttribute(currentElement, "sort", Me.Sort)
            parentElement.AppendChild(currentElement)
        End Sub
        Public Overrides Sub Reload()
        End Sub
        Public Overloads Function Save() As Integer
            Return Provider.View.Save(Me)
        End Function
        ''' <summary>
        ''' The shared form and the instance form both delete by id through provider.View. The
        ''' instance form uses this view's own ViewId.
        ''' </summary>
        Public Overloads Shared Sub Delete(provider As Provider, viewId As Integer)
            If (provider Is Nothing) Then Throw New ArgumentNullException("provider")
            provider.View.Delete(viewId)
        End Sub
        Public Overloads Sub Delete()
            If (Provider Is Nothing) Then Throw New ArgumentNullException("provider")
            Provider.View.Delete(Me.ViewId)
        End Sub
        ''' <summary>
        ''' The check itself is done by provider.View.ChekName. The instance overload passes this
        ''' view's own ViewId and Name.
        ''' </summary>
        Public Overloads Shared Function CheckName(provider As Provider, viewId As Integer, name As String) As Boolean
            If (provider Is Nothing) Then Throw New ArgumentNullException("provider")
            Return provider.View.ChekName(viewId, name)
        End Function
        Public Overloads Function CheckName() As Boolean
            If (Provider Is Nothing) Then Throw New ArgumentNullException("provider")
            Return Provider.View.ChekName(ViewId, Name)
        End Function
        Public Overloads Shared Function InUse(provider As Provider, viewId As Integer) As Boolean
            If (provider Is Nothing) Then Throw New ArgumentNullException("provider")
            Return provider.View.InUse(viewId)
        End Function
        Public Overloads Shared Function LoadAll(provider As Provider, typeLoadAll As View.TypeLoadAll) As GartaNiaObjectList(Of View)
            If (provider Is Nothing) Then Throw New ArgumentNullException("provider")
            Return provider.View.LoadAll(typeLoadAll)
        End Function
        ''' <summary>
        ''' A viewId of 0 returns Nothing before provider is checked, so 0 means no view rather than
        ''' an error. Negative ids throw ArgumentOutOfRangeException.
        ''' </summary>
        Public Overloads Shared Function LoadById(provider As Provider, viewId As Integer) As View
            If (viewId = 0) Then Return Nothing
            If (provider Is Nothing) Then Throw New ArgumentNullException("provider")
            If (viewId <= 0) Then
                Throw New ArgumentOutOfRangeException("ViewId", viewId, "The parameter have a value above 0")
            End If
            Return provider.View.LoadById(viewId)
        End Function
        ''' <summary>
        ''' Returns the nearest node the view admits, starting at node and moving up through its
        ''' parents. It returns Nothing if nothing is admitted before reaching a node whose Parent
        ''' is 0 or less. Customer and Project nodes always pass, and with ViewId 0 every node
        ''' except a RegularFolder passes directly.
        ''' </summary>
        Public Shared Function AllowedByView(provider As Provider, node As NodeBase, view As View) As NodeBase
            If (provider Is Nothing) Then Throw New ArgumentNullException("provider")
            If (node.NodeType = NodeType.Customer OrElse node.NodeType = NodeType.Project OrElse (view.ViewId = 0 AndAlso node.NodeType <> NodeType.RegularFolder)) Then Return node
            Dim vn As NodeBase = Nothing
            Dim type As NodeType = node.NodeType
            Dim nodeId As Integer = node.Id
            ' A RegularFolder is checked by treating its own Id as a file id, and the result is a
            ' new RegularFolder node, not the input node. File and FormFile nodes are checked
            ' through the file they point to and, if admitted, return the input node itself. Other
            ' node types pass unchanged.
            Select Case type
                Case NodeType.RegularFolder
                    vn = GetFileAllowedByView(provider, nodeId, view)
                Case NodeType.File
                    Dim ff As File = File.LoadById(provider, DirectCast(node, Nodes.FileFolder).FileId, False, False, True, True, False, False)
                    If (Not ff Is Nothing AndAlso Not GetFileAllowedByView(provider, ff.Id, view) Is Nothing) Then
                        vn = node
                    End If
                Case NodeType.FormFile
                    Dim ff As File = File.LoadById(provider, DirectCast(node, FormFolder).FileId, False, False, True, True, False, False)
                    If (Not ff Is Nothing AndAlso Not GetFileAllowedByView(provider, ff.Id, view) Is Nothing) Then
                        vn = node
                    End If
                Case Else
                    vn = node
            End Select
            ' Example: a File node whose file status is not in the view has Parent 7, of type
            ' RegularFolder. The code loads node 7 and checks file 7; if its status matches, a new
            ' RegularFolder node for 7 is returned, otherwise the climb continues from node 7's
            ' parent.
            If (vn Is Nothing AndAlso node.Parent > 0) Then
                Dim pn = NodeBase.LoadByIdAndType(provider, node.Parent, node.ParentNodeType, False)
                vn = AllowedByView(provider, pn, view)
            End If
            Return vn
        End Function
        ''' <summary>
        ''' Returns a new RegularFolder node for fileId when the file loads and the view admits it.
        ''' It returns Nothing when fileId is 0 or less, the file does not load, or the file's
        ''' status is 0 or less or not in the view. ViewId 0 admits any loaded file whatever its
        ''' status.
        ''' </summary>
        Private Shared Function GetFileAllowedByView(provider As Provider, fileId As Integer, view As View) As NodeBase
            If (fileId > 0) Then
                Dim loadedFile As File = File.LoadById(provider, fileId, False, False, True, True, False, False)
                If (Not loadedFile Is Nothing) Then
                    If (view.ViewId = 0) Then
                        Return NodeBase.InitializeNode(provider, loadedFile.Id, NodeType.RegularFolder, 0, NodeType.None, "", FileFolder.FolderTypes.Regular, 0, 0, 0, False)
                    Else
                        Dim fileStatusId As Integer = loadedFile.Status
                        If (fileStatusId > 0) Then
                            ' Each entry of Statuses is cast to FileStatus, so this path expects a
                            ' file view. The first matching FileStatusId ends the search.
                            For Each status As FileStatus In view.Statuses
                                If (status.FileStatusId = fileStatusId) Then
                                    Return NodeBase.InitializeNode(provider, loadedFile.Id, NodeType.RegularFolder, 0, NodeType.None, "", FileFolder.FolderTypes.Regular, 0, 0, 0, False)
                                End If
                            Next
                        End If
                    End If
                End If
            End If
            Return Nothing
        End Function
        ''' <summary>
        ''' This uses Shadows, not Overrides, so a call through a GartaNiaObject reference runs the
        ''' base Clone instead.
        ''' </summary>
        Public Shadows Function Clone() As View
            Return DirectCast(MyBase.Clone(), View)
        End Function
        ''' <summary>
        ''' Public entry point, since the constructor is Friend; it rejects a missing provider. The
        ''' new view keeps ViewId 0 until it is set.
        ''' </summary>
        Public Shared Function Create(provider As Provider) As View
            If (provider Is Nothing) Then Throw New ArgumentNullException("provider")
            Return New View(provider)
        End Function
    End Class
End Namespace
