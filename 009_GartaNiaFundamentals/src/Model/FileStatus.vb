' Models a file status record that is loaded, saved, checked and deleted through the provider's
' FileStatus store. Its linked FileStatusPropertyFileStatus rows, label title and icon are fetched
' on first read and then cached in private fields. Shared helpers decide whether a file, folder or
' document node may be managed by reading lock flags from the file and folder caches or from a
' document. ToXml and ParseXmlElement form a round trip of the persisted fields. The user-friendly
' XML entry points route version 1.0 to those same methods.
Imports GartaNia.Fundamentals.Model.Icon
Imports GartaNia.Fundamentals.Enums.Designer
Imports System.ComponentModel
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.MicrosoftOfficeProperty

Namespace Model

    Public Class FileStatus
        Inherits GartaNia.Fundamentals.Model.GartaNiaObject

        ''' <summary>
        ''' Fields available for property basr
        ''' </summary>
        Public Shared Function GetAvailabelBaseFieldTypeList() As GartaNia.Fundamentals.Enums.Designer.BaseFieldType()
            ' A new array of seven base field types is built on every call, so a caller that
            ' changes its copy does not change what later calls return.
            Dim baseFieldTypes() As GartaNia.Fundamentals.Enums.Designer.BaseFieldType = {
                    BaseFieldType.UserDefined,
                    BaseFieldType.SingleSelection,
                    BaseFieldType.Decimal,
                    BaseFieldType.Date,
                    BaseFieldType.FileStatus,
                    BaseFieldType.Integer,
                    BaseFieldType.Text}

            Return baseFieldTypes

        End Function

        Public Shared Function GetProjectAvailabelSystemFieldList() As List(Of GartaNiaBuiltInField)

            ' Four built-in fields are returned in a new list on each call, so one caller adding
            ' or removing entries does not affect another.
            Dim list As New List(Of GartaNiaBuiltInField) From {
            GartaNiaBuiltInField.CaseOwnerName,
            GartaNiaBuiltInField.Type,
            GartaNiaBuiltInField.Status,
            GartaNiaBuiltInField.Subject
            }

            Return list


        End Function


#Region " Constructors "
        ''' <summary>
        ''' Code outside the assembly gets instances through Create, which passes the provider on to
        ''' the GartaNiaObject base.
        ''' </summary>
        Friend Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub
        Public Shared Function Create(ByVal provider As Provider) As FileStatus
            Dim returnObject As New FileStatus(provider)
            Return returnObject
        End Function
#End Region

#Region "Fields"

        Private _FileStatusId As Integer
        Private _Status As String

        Public ReadOnly Property Title As String
            Get
                ' The label is looked up from Status on the first read and kept in _Title.
                ' Changing Status afterwards keeps returning the cached label, and Reload, being
                ' empty, does not clear it.
                If _Title Is Nothing Then
                    _Title = Label.GetLabel(Status, Provider)
                End If

                Return _Title
            End Get
        End Property
        Private _Title As String = Nothing
        Private _Sort As Integer

        Private _FileStatusProperties As GartaNiaObjectList(Of FileStatusPropertyFileStatus)
        Private _IsAvailable As Boolean
        Private _IsShownInFilter As Boolean

        ''' <summary>
        ''' These are nullable so that Nothing means not yet computed. CanManageFile and
        ''' StatusNotSetByUser fill them on first read and return the cached value after that.
        ''' </summary>
        Private _CanManageFile As Boolean? = Nothing
        Private _StatusNotSetByUser As Boolean? = Nothing
        ''' <summary>
        ''' Assigning Nothing to an Integer gives 0, and 0 is a value for which the Icon getter
        ''' loads nothing and returns Nothing.
        ''' </summary>
        Private _IconId As Integer = Nothing
        Private _Icon As Model.Icon.Icon
        ''' <summary>
        ''' Nothing gives the enum's zero value, which ToXml writes out as nativeStatus 0.
        ''' </summary>
        Private _NativeStatus As Enums.FileStatusNativeStatus = Nothing

        ''' <summary>
        ''' This is the upper bound for Condition, but the Condition setter does not check the
        ''' length.
        ''' </summary>
        Public Const ConditionMaxLength As Integer = 4000
        Private _Condition As String

        Private Shared Object_NodeType As Enums.NodeType
        Private Shared Object_Id As Integer
        Private Shared Object_CannotManageFile As Boolean
        Private Shared Object_CannotManageDocument As Boolean

#End Region

#Region "Properties"

        Public Property FileStatusId() As Integer
            Get
                Return _FileStatusId
            End Get
            Set(ByVal value As Integer)
                _FileStatusId = value
            End Set
        End Property

        ''' <summary>
        ''' This is the upper bound for Status, but the Status setter does not check the length.
        ''' </summary>
        Public Const StatusMaxLength As Integer = 30

        Public Property Status() As String
            Get
                Return _Status
            End Get
            Set(ByVal value As String)
                _Status = value
            End Set
        End Property

        Public Property Sort() As Integer
            Get
                Return _Sort
            End Get
            Set(ByVal value As Integer)
                _Sort = value
            End Set
        End Property

        Public Property FileStatusProperties() As GartaNiaObjectList(Of FileStatusPropertyFileStatus)
            Get
                ' The first read loads this status's links through the provider. If that returns
                ' Nothing, an empty list is cached instead, so the getter never yields Nothing.
                ' Assigning Nothing through the setter makes the next read load from the provider
                ' again.
                If _FileStatusProperties Is Nothing Then
                    _FileStatusProperties = Me.Provider.FileStatusPropertyFileStatus.LoadByFileStatus(Me)

                    If _FileStatusProperties Is Nothing Then
                        _FileStatusProperties = New GartaNiaObjectList(Of FileStatusPropertyFileStatus)()
                    End If
                End If

                Return _FileStatusProperties
            End Get
            Set(ByVal value As GartaNiaObjectList(Of FileStatusPropertyFileStatus))
                _FileStatusProperties = value
            End Set
        End Property

        Public Property IsAvailable() As Boolean
            Get
                Return _IsAvailable
            End Get
            Set(ByVal value As Boolean)
                _IsAvailable = value
            End Set
        End Property

        Public Property IsShownInFilter() As Boolean
            Get
                Return _IsShownInFilter
            End Get
            Set(ByVal value As Boolean)
                _IsShownInFilter = value
            End Set
        End Property


        ''' <summary>
        ''' Because the error flag is True, any use of this property is a compile error. The getter
        ''' gives False when a link to FileIsLocked exists and True otherwise, cached after the
        ''' first read.
        ''' </summary>
        <Obsolete("CanManageFile shouldn't be used in current GartaNia model. Please, use File.Locked, FileFolder.ParentFileIsLocked, Document.Locked, Document.ParentFileIsLocked", True)>
        Public ReadOnly Property CanManageFile() As Boolean
            Get
                If Not _CanManageFile.HasValue Then
                    _CanManageFile = True

                    If FileStatusProperties IsNot Nothing Then
                        For index As Integer = FileStatusProperties.Count - 1 To 0 Step -1
                            If FileStatusProperties.Item(index).FileStatusProperty.FileStatusPropertyId = Enums.FileStatusProperty.FileIsLocked Then
                                _CanManageFile = False
                                Exit For
                            End If
                        Next
                    End If
                End If

                Return _CanManageFile.Value
            End Get
        End Property

        Public ReadOnly Property StatusNotSetByUser() As Boolean
            Get
                ' This is computed only once. It starts as False and becomes True as soon as a
                ' linked property has the StatusNotSetByUser id; the backward scan stops at the
                ' first match. Replacing FileStatusProperties later does not recompute the cached
                ' answer.
                If Not _StatusNotSetByUser.HasValue Then
                    _StatusNotSetByUser = False

                    If FileStatusProperties IsNot Nothing Then
                        For index As Integer = FileStatusProperties.Count - 1 To 0 Step -1
                            If FileStatusProperties.Item(index).FileStatusProperty.FileStatusPropertyId = Enums.FileStatusProperty.StatusNotSetByUser Then
                                _StatusNotSetByUser = True
                                Exit For
                            End If
                        Next
                    End If
                End If

                Return _StatusNotSetByUser.Value
            End Get
        End Property

        Public Property IconId As Integer
            Get
                Return _IconId
            End Get
            Set(ByVal value As Integer)
                _IconId = value
            End Set
        End Property


        Public ReadOnly Property Icon As Model.Icon.Icon
            Get
                ' The icon is loaded only for a positive IconId, so with IconId 0 the getter
                ' returns Nothing. The provider is handed over through a TryCast to
                ' Providers.Database.Provider. If the lookup finds nothing, an empty Icon from
                ' Create is cached so later reads do not query again. ResetIcons clears that
                ' cache.
                If _Icon Is Nothing AndAlso IconId > 0 Then
                    _Icon = Model.Icon.Icon.LoadById(TryCast(Provider, Providers.Database.Provider), IconId, True)
                    If _Icon Is Nothing Then
                        _Icon = Model.Icon.Icon.Create(Provider)
                    End If
                End If

                Return _Icon
            End Get
        End Property


        Public Property NativeStatus As Enums.FileStatusNativeStatus
            Get
                Return _NativeStatus
            End Get
            Set(value As Enums.FileStatusNativeStatus)
                _NativeStatus = value
            End Set
        End Property


        Public ReadOnly Property NativeStatusString As String
            Get
                ' This reads the backing field and turns the enum value into text through
                ' EnumValueToLabel.
                Return EnumValueToLabel.EnumValueToString(_NativeStatus)
            End Get
        End Property


        Public Property Condition As String
            Get
                Return _Condition
            End Get
            Set(value As String)
                _Condition = value
            End Set
        End Property


#End Region

#Region " Methods "

        Public Shared Function LoadByUniqueStatus(ByVal provider As Provider, ByVal fileStatusPropertyId As Enums.FileStatusProperty, Optional fileType As FileType = Nothing) As FileStatus

            ' A file type with a positive DefaultStatusId wins outright: that status is loaded by
            ' id and the requested property is ignored. For example, DefaultStatusId 12 returns
            ' LoadById(provider, 12) whatever property was asked for.
            If fileType IsNot Nothing AndAlso fileType.DefaultStatusId > 0 Then

                Return LoadById(provider, fileType.DefaultStatusId)

            Else
                ' Without a usable default, the status of the first link row carrying the property
                ' is returned. When no such row exists, the result is Nothing.
                Dim uniqueStatusProperty As GartaNiaObjectList(Of FileStatusPropertyFileStatus) = FileStatusPropertyFileStatus.LoadByFileStatusPropertyId(provider, fileStatusPropertyId)
                If uniqueStatusProperty IsNot Nothing AndAlso uniqueStatusProperty.Count > 0 Then
                    Return uniqueStatusProperty(0).FileStatus
                Else
                    Return Nothing
                End If
            End If

        End Function

        Public Shared Sub ResetUniqueStatus(ByVal provider As Provider, ByVal FileStatusPropertyId As Enums.FileStatusProperty)
            provider.FileStatus.ResetUniqueStatus(FileStatusPropertyId)
        End Sub


        Public Shared Function LoadAvailableStatusList(ByVal provider As Provider, ByVal fileStatusId As Integer, ByVal fileTypeId As Integer, fileId As Integer) As GartaNiaObjectList(Of FileStatus)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.FileStatus.LoadAvailableStatusList(fileStatusId, fileTypeId, fileId)

        End Function


        Public Shared Sub Delete(ByVal provider As Provider, ByVal FileStatusId As Integer)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            provider.FileStatus.Delete(FileStatusId)

        End Sub

        Public Shared Function InUse(ByVal provider As Provider, ByVal FileStatusId As Integer) As Boolean

            ' The zero check runs before the provider check, so InUse(Nothing, 0) returns False
            ' without throwing. An id such as -1 passes the provider check and then throws
            ' ArgumentOutOfRangeException. Only positive ids reach the provider.
            If FileStatusId = 0 Then
                Return False
            End If

            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            If FileStatusId <= 0 Then
                Throw New ArgumentOutOfRangeException("FileStatusId", FileStatusId, "The parameter has the value of 0 or below")
            End If

            Return provider.FileStatus.InUse(FileStatusId)


        End Function

        ''' <summary>
        ''' This is the instance form of the shared CheckName below. It uses this object's own
        ''' FileStatusId and Status, so both must be set before the call.
        ''' </summary>
        Public Function CheckName() As Boolean
            If Provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return Provider.FileStatus.CheckName(FileStatusId, Status)
        End Function

        Public Shared Function CheckName(ByVal provider As Provider, ByVal FileStatusId As Integer, ByVal status As String) As Boolean
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.FileStatus.CheckName(FileStatusId, status)
        End Function


        ''' <summary>
        ''' This object is handed to the provider, and the provider's Integer result is returned
        ''' unchanged.
        ''' </summary>
        Public Function Save() As Integer
            Return Provider.FileStatus.Save(Me)
        End Function

        Public Shared Function LoadAll(ByVal provider As Provider) As GartaNiaObjectList(Of Model.FileStatus)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.FileStatus.LoadAll()


        End Function

        Public Shared Function LoadAllShownInFilters(ByVal provider As Provider) As GartaNiaObjectList(Of Model.FileStatus)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.FileStatus.LoadAllShownInFilters()


        End Function


        Public Shared Function LoadById(ByVal provider As Provider, ByVal FileStatusId As Integer) As Model.FileStatus
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            ' Non-positive ids give Nothing without calling the provider, whereas InUse throws for
            ' negative ids.
            If FileStatusId <= 0 Then
                Return Nothing
            End If

            Return provider.FileStatus.LoadById(FileStatusId)


        End Function

        ''' <summary>
        ''' The override is empty, so calling Reload leaves the cached title, linked properties,
        ''' icon and computed flags as they are.
        ''' </summary>
        Public Overrides Sub Reload()

        End Sub

        Public Overloads Function Clone(Optional ByVal cloneLinkedObjects As Boolean = False) As FileStatus
            ' The base clone is cast back to FileStatus. With cloneLinkedObjects True, the copy
            ' gets a new list holding a clone of each link, and reading FileStatusProperties on
            ' the source may first load those links from the provider. With False, the links stay
            ' as the base clone leaves them.
            Dim returnObject As FileStatus = DirectCast(MyBase.Clone(), FileStatus)
            If cloneLinkedObjects Then
                returnObject.FileStatusProperties = New GartaNiaObjectList(Of FileStatusPropertyFileStatus)()
                For Each fileStatusPropertyFileStatus As FileStatusPropertyFileStatus In FileStatusProperties
                    returnObject.FileStatusProperties.Add(fileStatusPropertyFileStatus.Clone)
                Next
            End If
            Return returnObject
        End Function


        Public Sub ResetIcons()
            ' Clearing _Icon makes the next Icon read look the icon up again by IconId.
            _Icon = Nothing
        End Sub


        Public Shared Function FileStatusWithActivenativeStatusExists(provider As Provider) As Boolean
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.FileStatus.FileStatusWithActivenativeStatusExists()

        End Function


        Public Shared Function Object_CanManageFile(provider As Provider, nodeType As Enums.NodeType, id As Integer, Optional useCache As Boolean = False, Optional selectedNodeBase As Model.Nodes.NodeBase = Nothing) As Boolean

            ' The answer comes from lock flags: File and PACFile use the cached file's Locked, and
            ' FileFolder uses the cached folder's ParentFileIsLocked. Document uses either the
            ' passed node or a document loaded by id. Any other node type returns True; for
            ' example, a locked File gives False and an unlisted type gives True.
            Select Case nodeType

                Case Enums.NodeType.File, Enums.NodeType.PACFile
                    Return Not Fundamentals.FileCache.LoadFileById(provider, id).Locked

                Case Enums.NodeType.FileFolder
                    Return Not Fundamentals.FileFolderCache.LoadById(provider, id).ParentFileIsLocked

                Case Enums.NodeType.Document
                    ' When selectedNodeBase is passed it must be a Nodes.Document, because CType
                    ' throws InvalidCastException for any other type. When it is Nothing, the
                    ' document is loaded by id with all seven flags False.
                    If selectedNodeBase IsNot Nothing Then
                        Return Not CType(selectedNodeBase, Model.Nodes.Document).LockedOrParentFileLocked()
                    Else
                        Return Not Model.Document.LoadById(provider, id, False, False, False, False, False, False, False).LockedOrParentFileIsLocked
                    End If

                Case Else
                    Return True
            End Select


        End Function

        Public Shared Function Object_CanManageFolder(provider As Provider, nodeType As Enums.NodeType, id As Integer, destination As Model.Nodes.NodeBase, Optional useCache As Boolean = False) As Boolean


            ' Unlike Object_CanManageFile, PACFile has no case here and Document always gives
            ' True. A node type without a case falls out of the Select and returns False, the
            ' Boolean default.
            Select Case nodeType

                Case Enums.NodeType.File
                    Return Not Fundamentals.FileCache.LoadFileById(provider, id).Locked

                Case Enums.NodeType.FileFolder
                    Return Not Fundamentals.FileFolderCache.LoadById(provider, id).ParentFileIsLocked

                Case Enums.NodeType.Document
                    Return True

            End Select

        End Function

        Public Shared Function Object_CanManageDocument(provider As Provider, nodeType As Enums.NodeType, id As Integer, destination As Model.Nodes.NodeBase, Optional useCache As Boolean = False) As Boolean

            ' File and PACFile are allowed only when the cached file reports
            ' NotLockedAndNotPACFile. For Document, the answer comes from destination cast to
            ' Nodes.Document rather than from id, so destination must be of that type. Unlisted
            ' node types return False.
            Select Case nodeType

                Case Enums.NodeType.File, Enums.NodeType.PACFile
                    Return Fundamentals.FileCache.LoadFileById(provider, id).NotLockedAndNotPACFile

                Case Enums.NodeType.FileFolder
                    Return Not Fundamentals.FileFolderCache.LoadById(provider, id).ParentFileIsLocked

                Case Enums.NodeType.Document
                    Return Not CType(destination, Model.Nodes.Document).Locked

            End Select

        End Function

#End Region

#Region " XML "

        Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            ' The base class creates the element and this adds the eight persisted attributes.
            ' Title, the linked properties and the Icon object are not written.
            Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)
            SetAttributesToElement(currentElement)
            Return currentElement
        End Function

        Public Overloads Sub ToXml(parentElement As System.Xml.XmlElement, name As String)
            ' This writes the same attributes under a caller-chosen element name appended to
            ' parentElement. FileStatusPropertyFileStatus.ToXml calls it with the name fileStatus,
            ' and the three-argument FromXml reads such an element back.
            Dim currentElement As System.Xml.XmlElement = parentElement.OwnerDocument.CreateElement(name)
            SetAttributesToElement(currentElement)
            parentElement.AppendChild(currentElement)
        End Sub

        Private Overloads Sub SetAttributesToElement(ByRef currentElement As System.Xml.XmlElement)

            SetAttribute(currentElement, "FileStatusId", Me.FileStatusId)
            SetAttribute(currentElement, "status", Me.Status)
            SetAttribute(currentElement, "sort", Me.Sort)
            SetAttribute(currentElement, "isAvailable", Me.IsAvailable)
            SetAttribute(currentElement, "isShownInFilter", Me.IsShownInFilter)
            SetAttribute(currentElement, "iconId", Me.IconId)
            ' The enum is stored as its integer so that ParseXmlElement can cast it back.
            SetAttribute(currentElement, "nativeStatus", CInt(Me.NativeStatus))
            SetAttribute(currentElement, "condition", Me.Condition)

        End Sub

        Protected Overrides Function ToUserFriendlyXmlVersion1_0(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Return Me.ToXml(parentElement)
        End Function

        ''' <summary>
        '''     Parses FileStatus from the XML. Should be compatible with ToXml() output
        ''' </summary>
        Public Overloads Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As FileStatus
            ' Only an element named exactly FileStatus is accepted here. An element written by the
            ' named ToXml overload under another name must be read through the three-argument
            ' FromXml.
            If currentElement.Name <> GetType(FileStatus).Name Then
                Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(FileStatus).Name, currentElement.Name))
            End If

            Return ParseXmlElement(provider, currentElement)
        End Function

        Public Overloads Shared Function FromXml(ByVal provider As Provider, ByVal parentElement As System.Xml.XmlElement, ByVal name As String) As FileStatus
            If parentElement.HasChildNodes Then
                Dim child As Xml.XmlNode
                ' The first child element whose name matches is parsed, without any tag check. The
                ' result is Nothing when no child matches or parentElement has no children.
                For Each child In parentElement.ChildNodes
                    If child.Name = name Then
                        Dim currentElement As System.Xml.XmlElement = TryCast(child, System.Xml.XmlElement)
                        If currentElement IsNot Nothing Then
                            Return FileStatus.ParseXmlElement(provider, currentElement)
                        End If
                    End If
                Next
            End If

            Return Nothing
        End Function


        Public Overloads Shared Function FromUserFriendlyXml(provider As Provider, currentElement As System.Xml.XmlElement, version As String) As GartaNia.Fundamentals.Model.FileStatus
            ' Only version 1.0 is known; any other string, such as 2.0, raises
            ' NotImplementedException.
            Select Case version
                Case "1.0"
                    Return FromUserFriendlyXmlVersion1_0(provider, currentElement)
                Case Else
                    Throw New NotImplementedException("Parsing is not implemented for type """ & GetType(FileStatus).Name & """ in  version " & version)
            End Select
        End Function

        Protected Overloads Shared Function FromUserFriendlyXmlVersion1_0(provider As Provider, currentElement As System.Xml.XmlElement) As GartaNia.Fundamentals.Model.FileStatus
            Return FromXml(provider, currentElement)
        End Function

        Private Overloads Shared Function ParseXmlElement(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As FileStatus
            Dim returnObject As FileStatus = FileStatus.Create(provider)

            ' Id, status and sort are read unconditionally. The remaining attributes are applied
            ' only when present, so an element without them keeps the defaults False, 0 and
            ' Nothing.
            returnObject.FileStatusId = GetInteger(currentElement, "FileStatusId")
            returnObject.Status = GetString(currentElement, "status")
            returnObject.Sort = GetInteger(currentElement, "sort")
            If currentElement.Attributes("isAvailable") IsNot Nothing Then
                returnObject.IsAvailable = GetBoolean(currentElement, "isAvailable")
            End If
            If currentElement.Attributes("isShownInFilter") IsNot Nothing Then
                returnObject.IsShownInFilter = GetBoolean(currentElement, "isShownInFilter")
            End If
            If currentElement.Attributes("iconId") IsNot Nothing Then
                returnObject.IconId = GetInteger(currentElement, "iconId")
            End If
            If currentElement.HasAttribute("nativeStatus") Then
                returnObject.NativeStatus = CType(GetInteger(currentElement, "nativeStatus"), Enums.FileStatusNativeStatus)
            End If
            If currentElement.Attributes("condition") IsNot Nothing Then
                returnObject.Condition = GetString(currentElement, "condition")
            End If

            Return returnObject
        End Function


        Public Overrides Function ToString() As String
            ' This returns the raw Status text, not the label that Title looks up.
            Return Status
        End Function


#End Region
    End Class

End Namespace
