Option Strict On
Option Explicit On
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Interfaces
Imports GartaNia.Fundamentals.Interfaces.Designer
Imports GartaNia.Fundamentals.Model.Designer
Namespace Model

''' <summary>
''' This class represents a single OrganizationalUnit in GartaNia.
''' </summary>
''' <remarks></remarks>
Public Class OrganizationalUnit : Inherits GartaNiaObject : Implements IEditableObject, IObjectWithPermissions


    ''' <summary>
    ''' Friend, so code outside this assembly gets instances only through the shared functions such
    ''' as Create, LoadById and FromXml.
    ''' </summary>
    Friend Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

#Region " Base properties overridings"

    Public Overrides ReadOnly Property IsNewObject() As Boolean
        Get
            ' 0 marks an object not yet saved. ObjectIsCreated returns the opposite test (id <>
            ' 0), and both must stay in step.
            Return OrganizationalUnitId = 0
        End Get
    End Property
#End Region

#Region " Change tracking readonly properties "

    ''' <summary>
    ''' Gets the exact time and date the the current OrganizationalUnit was created at. [UTC Time]
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private _Created As Date
    Public Property Created() As Date
        Get
            Return _Created
        End Get
        Set(ByVal Value As Date)
            _Created = Value
        End Set
    End Property

    ''' <summary>
    ''' This is a view over Created, which holds UTC. At UTC+2, setting 10:00 local stores 08:00,
    ''' and reading it back gives 10:00.
    ''' </summary>
    Public Property Created_LocalTime() As Date
        Get
            Return Created.ToLocalTime
        End Get
        Set(ByVal value As Date)
            Created = value.ToUniversalTime
        End Set
    End Property
    ''' <summary>
    ''' The user name of the user who created the current OrganizationalUnit.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private _CreatedBy As Integer
    Public Property CreatedBy() As Integer
        Get
            Return _CreatedBy
        End Get
        Set(ByVal Value As Integer)
            _CreatedBy = Value
        End Set
    End Property
 
    Private _CreatedBy_DisplayName As String
    Public Property CreatedBy_DisplayName() As String
        Get
            Return _CreatedBy_DisplayName
        End Get
        Set(ByVal Value As String)
            _CreatedBy_DisplayName = Value
        End Set
    End Property
    ''' <summary>
    ''' The CreatedBy_Name setter does not check this limit.
    ''' </summary>
    Public Const CreatedBy_NameMaxLength As Integer = 50

    Private _CreatedBy_Name As String
    Public Property CreatedBy_Name() As String
        Get
            Return _CreatedBy_Name
        End Get
        Set(ByVal Value As String)
            _CreatedBy_Name = Value
        End Set
    End Property
    ''' <summary>
    '''  An unique GUID for every OrganizationalUnit
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private _Guid As String
    Public Property Guid() As String
        Get
            Return _Guid
        End Get
        Set(ByVal Value As String)
            _Guid = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets the time and date the the current OrganizationalUnit changed last time. [UTC Time]
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private _LastEdited As Date
    Public Property LastEdited() As Date
        Get
            Return _LastEdited
        End Get
        Set(ByVal Value As Date)
            _LastEdited = Value
        End Set
    End Property
    ''' <summary>
    ''' The same conversion as Created_LocalTime, applied to LastEdited.
    ''' </summary>
    Public Property LastEdited_LocalTime() As Date
        Get
            Return LastEdited.ToLocalTime
        End Get
        Set(ByVal value As Date)
            LastEdited = value.ToUniversalTime
        End Set
    End Property
    ''' <summary>
    ''' The user name of the user who changed the current OrganizationalUnit last time.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private _LastEditedBy As Integer
    Public Property LastEditedBy() As Integer
        Get
            Return _LastEditedBy
        End Get
        Set(ByVal Value As Integer)
            _LastEditedBy = Value
        End Set
    End Property
    ''' <summary>
    ''' The LastEditedBy_Name setter does not check this limit.
    ''' </summary>
    Public Const LastEditedBy_NameMaxLength As Integer = 50

    Private _LastEditedBy_Name As String
    Public Property LastEditedBy_Name() As String
        Get
            Return _LastEditedBy_Name
        End Get
        Set(ByVal Value As String)
            _LastEditedBy_Name = Value
        End Set
    End Property
    Private _LastEditedBy_DisplayName As String

    Public Property LastEditedBy_DisplayName() As String
        Get
            Return _LastEditedBy_DisplayName
        End Get
        Set(ByVal Value As String)
            _LastEditedBy_DisplayName = Value
        End Set
    End Property

#End Region

#Region " Main properties "

    ''' <summary>
    ''' The name of the current OrganizationalUnit. 
    ''' </summary>
    ''' <value>
    ''' length: 1-255 characters
    ''' </value>
    ''' <returns>
    ''' length: 1-255 characters
    ''' </returns>
    ''' <remarks>
    ''' The name can be longer without whitespaces -just 255 characters needed. 
    ''' Defaults to empty string!
    ''' </remarks>
    Public Const NameMaxLength As Integer = 255
    ''' <summary>
    ''' The field has no initializer, so Name is Nothing on a new object until something assigns it.
    ''' </summary>
    Private _Name As String
    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal Value As String)
            _Name = Value
        End Set
    End Property

    ''' <summary>
    ''' An optional description for the current OrganizationalUnit. 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Const DescriptionMaxLength As Integer = 255
    Private _Description As String
    Public Property Description() As String
        Get
            Return _Description
        End Get
        Set(ByVal Value As String)
            _Description = Value
        End Set
    End Property

    ''' <summary>
    ''' The unique Primary Key of the Current OrganizationalUnit. 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>Forreign key to the OrganizationalUnit and Edition table as parent</remarks>
    Private _OrganizationalUnitId As Integer
    Public Property OrganizationalUnitId() As Integer
        Get
            Return _OrganizationalUnitId
        End Get
        Set(ByVal Value As Integer)
            _OrganizationalUnitId = Value
        End Set
    End Property

    ''' <summary>
    ''' The OrganizationalUnit in wich this OrganizationalUnit lies. If the ParentId is 1 it means the Root. 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>Forreign key to the OrganizationalUnit and Edition table as parent</remarks>
    Private _ParentId As Integer
    Public Property ParentId() As Integer
        Get
            Return _ParentId
        End Get
        Set(ByVal Value As Integer)
            _ParentId = Value
        End Set
    End Property

    ''' <summary>
    ''' The OrganizationalUnit in wich this OrganizationalUnit lies. If the ParentId is 1 it means the Root. 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>Forreign key to the OrganizationalUnit and Edition table as parent</remarks>
    Public ReadOnly Property ParentType() As NodeType
        Get
            ' This always reports organizationalUnit, whatever node ParentId points to.
            Return NodeType.organizationalUnit
        End Get
    End Property

    ''' <summary>
    ''' The sorting of the item. (Like a priority)
    ''' </summary>
    ''' <value></value>
    ''' <returns>Must be a positive integer.</returns>
    ''' <remarks></remarks>
    Private _Sort As Double
    ''' <summary>
    ''' Sort is a Double serialized as "sort", and it is separate from the Integer Sorting
    ''' serialized as "sorting". Changing one never changes the other.
    ''' </summary>
    Public Property Sort() As Double
        Get
            Return _Sort
        End Get
        Set(ByVal Value As Double)
            _Sort = Value
        End Set
    End Property

    ''' <summary>
    '''  Path of the Current Item. It stors the path like in you are usaind a file system. Similar to the file program path.
    ''' [1\3\20\89\84], this meants that the current OrganizationalUnit is in the OrganizationalUnit whitch id is: '84' 
    ''' and it lies in the OrganizationalUnit whitch id is '1' then it lies in the OrganizationalUnit whitch id is: '3' and it lies 
    ''' in the OrganizationalUnit whitch id is: '20' and it lies in the OrganizationalUnit whitch id is: '89'.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private _Path As String
    Public Property Path() As String
        Get
            Return _Path
        End Get
        Set(ByVal Value As String)
            _Path = Value
        End Set
    End Property

    ''' <summary>
    '''  0, 1, 2 or 3 ---> This property sets the the current OrganizationalUnit view. (SimpleListViewUserControl, DesignerFieldListViewUserControl, etc...)
    ''' 1 is Designer view, 0 and 2 are SimpleList view, 3 is taskList but it is not used in the menus. 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private _ColumnView As Integer
    ''' <summary>
    ''' A missing columnView attribute in FromXml leaves this at 0.
    ''' </summary>
    Public Property ColumnView() As Integer
        Get
            Return _ColumnView
        End Get
        Set(ByVal Value As Integer)
            _ColumnView = Value
        End Set
    End Property

    Private _TreeNodeFontString As String
    Public Property TreeNodeFontString() As String
        Get
            Return _TreeNodeFontString
        End Get
        Set(ByVal value As String)
            _TreeNodeFontString = value
        End Set
    End Property

    ''' <summary>
    ''' When the string is empty, the getter builds a fresh default font on every read; otherwise it
    ''' parses TreeNodeFontString on every read. Changes made to the returned object are not kept
    ''' until it is assigned back through the setter.
    ''' </summary>
    Public Property TreeNodeFont() As TreeNodeFont
        Get
            If String.IsNullOrEmpty(_TreeNodeFontString) Then
                Return New TreeNodeFont(Provider)
            Else
                Return TreeNodeFont.FromXmlString(Provider, _TreeNodeFontString)
            End If
        End Get
        Set(ByVal value As TreeNodeFont)
            ' value must not be Nothing, or the call throws NullReferenceException. The font is
            ' stored only as its XML string, and that string is what ToXml writes.
            _TreeNodeFontString = value.ToXmlString()
        End Set
    End Property

#End Region

#Region " Permission properties"
    ''' <summary>
    ''' The unique primary Id of the Note table.
    ''' </summary>
    Public Property PermissionRootRecordId As Integer Implements IObjectWithPermissions.PermissionRootRecordId

    ''' <summary>
    ''' Id of the table in witch the permission root object found.
    ''' </summary>
    Public Property PermissionRootTableId As TableId Implements IObjectWithPermissions.PermissionRootTableId

    ''' <summary>
    ''' ToXml does not write the permission properties, HasPermission or ApplicationName. An XML
    ''' round trip leaves them at their defaults: 0, False or Nothing.
    ''' </summary>
    Public Property PermissionsDisconnected As Boolean Implements IObjectWithPermissions.PermissionsDisconnected
#End Region

#Region " Designer properties "

    ''' <summary>
    ''' The value of the relation in the NoteRelations table
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>
    ''' Recomended to be from 0 to Max integer
    ''' </remarks>
    Private _Sorting As Integer
    Public Property Sorting() As Integer
        Get
            Return _Sorting
        End Get
        Set(ByVal Value As Integer)
            _Sorting = Value
        End Set
    End Property

    Private _Tag As String
    Public Property Tag() As String
        Get
            Return _Tag
        End Get
        Set(ByVal Value As String)
            _Tag = Value
        End Set
    End Property

    Private _HasPermission As Boolean
    Public Property HasPermission() As Boolean
        Get
            Return _HasPermission
        End Get
        Set(ByVal value As Boolean)
            _HasPermission = value
        End Set
    End Property

    Private _ApplicationName As String
    ''' <summary>
    ''' To identify the publishing application.
    ''' </summary>
    Public Property ApplicationName As String
        Get
            Return _ApplicationName
        End Get
        Set(value As String)
            _ApplicationName = value
        End Set
    End Property

#End Region

#Region " Method implementations "

    ''' <summary>
    ''' Deletes the OrganizationalUnit from the database
    ''' </summary>
    ''' <remarks>
    ''' Than object itself should be disposed as it won't contain valuable information after the deletion.
    ''' </remarks>
    Public Sub Delete()

        ' Unlike the shared Delete, this passes OrganizationalUnitId to the provider without a
        ' range check, so an unsaved object sends 0.
        Provider.OrganizationalUnit.Delete(OrganizationalUnitId)
    End Sub

    ''' <summary>
    ''' Moves the OrganizationalUnit to a new parent.
    ''' </summary>
    ''' <param name="moveToId">The id of the new parent entity.</param>
    ''' <remarks>The entity is fully handled inside the moveTo parent entity.</remarks>
    Public Sub Move(ByVal moveToId As Integer)
        ' The target id is checked before this object's id. The shared Move checks them in the
        ' opposite order, so the exception raised for two bad ids differs.
        If moveToId <= 0 Then Throw New ArgumentOutOfRangeException("moveToId", "Parameter must be greater than zero")
        If OrganizationalUnitId <= 0 Then Throw New ArgumentOutOfRangeException("Me.OrganizationalUnitId", "Move was executed on a OrganizationalUnit object with no Id set")
        Provider.OrganizationalUnit.Move(OrganizationalUnitId, moveToId, "")
    End Sub
    ''' <summary>
    ''' Reloads the OrganizationalUnit data from the underlying database.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub Reload()
    End Sub

    ''' <summary>
    ''' Saves the current OrganizationalUnit object to the database, or inserts the 
    ''' OrganizationalUnit is it's a new OrganizationalUnit.
    ''' </summary>
    ''' <remarks>
    ''' When the object is inserted, the OrganizationalUnitId will be set after the insertion.
    ''' </remarks>
    Public Function Save() As Integer
        ' The id returned by the provider is written back into this object. After an insert,
        ' IsNewObject and ObjectIsCreated flip without a reload.
        Me.OrganizationalUnitId = Provider.OrganizationalUnit.Save(Me)
        Return Me.OrganizationalUnitId
    End Function

    ''' <summary>
    ''' Executes a search in the OrganizationalUnit.Name, OrganizationalUnit.Description fields
    ''' for the passed in searchString.
    ''' </summary>
    ''' <param name="provider">The current GartaNia.Fundamentals.Model.Provider object</param>
    ''' <param name="searchString">A string to search for.</param>
    ''' <returns>A GartaNiaObjectList of OrganizationalUnit objects, empty list possible.</returns>
    ''' <remarks>
    ''' Wildcards are possible to use here.
    '''  </remarks>

    Public Shared Function SearchByTitle(ByVal provider As Provider, ByVal searchString As String) As GartaNiaObjectList(Of OrganizationalUnit)
        If provider Is Nothing Then Throw New ArgumentNullException("provider")

        Return provider.OrganizationalUnit.SearchByTitle(searchString)
    End Function

    ''' <summary>
    ''' Checks the name uniqueness in the level of the Organizational unit tree hierarchy sorrounding the organizationUnitId parameter.
    ''' </summary>
    ''' <param name="provider">The current GartaNia.Fundamentals.Model.Provider object</param>
    ''' <param name="organizationalUnitId">The ID of the current OrganizationalUnit object. Chose 0 if it's a new object.</param>
    ''' <param name="parentId">The ID of the parent node of the current object. Needeed to check in the current level.</param>
    ''' <param name="nodeType">The type of the current object.</param>
    ''' <param name="parentType">The type of the parent node.</param>
    ''' <param name="name">The current name to check in the current level.</param>
    ''' <param name="extension">The file type extension for this object in the level or not.</param>
    ''' <param name="copyPrompt">The text to show when worked with copying items.</param>
    ''' <param name="candidateName">It is returning a full unique name if the CheckName function return a False. If the current name are unique in the level, the function return the original input name with the copyPrompt text.</param>
    ''' <param name="relativePath">This string is not using in the checking name for the Organizational units, it's the unique path of the parent objects. (Example: JohnDoe\Folder1)</param>
    ''' <remarks>
    ''' Parsing Name: using for Note Name check. [Pieces of a name]; if the name would be OK, but the prefix part or the extension part are different is every way OK. If the checking Name in a level is containing these pieces it generates a unique candidateName.
    ''' <div class="alert alert-info"> For more information see the <a href="UserManual/developers-guide/namechecking.html">Name Checking chapter</a> in the Developers Guide pages.</div>
    ''' Checking Name White: Checking a name if the names in the levels are excactly the same.
    ''' Checking Name Windows Like: Its using in the Windows Explorer, checking if these is the original name, the parsing name, or an other same parsing name and different suffixes. ( ... (1), ... (2), ... (3), etc...)
    ''' </remarks>
    Public Shared Function CheckName(ByVal provider As Provider, ByVal organizationalUnitId As Integer, ByVal parentId As Integer, ByVal nodeType As NodeType, ByVal parentType As NodeType, _
                                     ByVal name As String, ByVal extension As String, ByVal copyPrompt As String, ByRef candidateName As String, _
                                     Optional ByVal relativePath As String = "") As Boolean
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        Dim result As String = provider.OrganizationalUnit.CheckName(organizationalUnitId, parentId, nodeType, parentType, name, extension, copyPrompt, candidateName, relativePath)
        ' The provider's answer is one string split on Chr(1). Only the first field is read here,
        ' and CBool must be able to parse it, so "True", "False" or a number; any other text
        ' throws InvalidCastException. The result must not be Nothing. candidateName is not taken
        ' from this split: it comes back through the ByRef argument given to the provider.
        Dim resultAsArray() As String = result.Split(Chr(1))
        Return CBool(resultAsArray(0))
    End Function

    ''' <summary>
    ''' Checks the name uniqueness in the level of the Organizational unit tree hierarchy sorrounding the organizationUnitId parameter.
    ''' </summary>
    ''' <param name="provider">The current GartaNia.Fundamentals.Model.Provider object</param>
    ''' <param name="organizationalUnitId">The ID of the current OrganizationalUnit object. Chose 0 if it's a new object.</param>
    ''' <param name="parentId">The ID of the parent node of the current object. Needeed to check in the current level.</param>
    ''' <param name="nodeType">The type of the current object.</param>
    ''' <param name="parentType">The type of the parent node.</param>
    ''' <param name="name">The current name to check in the current level.</param>
    ''' <param name="extension">The file type extension for this object in the level or not.</param>
    ''' <param name="candidateName">It is returning a full unique name if the CheckName function return a False. If the current name are unique in the level, the function return the original input name with the copyPrompt text.</param>
    ''' <param name="checkNameAction">(Like in Windows)The way to generate a unique name if the name is not unique ((1) for example).</param>
    ''' <param name="relativePath">This string is not using in the checking name for the Organizational units, it's the unique path of the parent objects. (Example: JohnDoe\Folder1)</param>
    ''' <remarks>
    ''' Parsing Name: using for Note Name check. [Pieces of a name]; if the name would be OK, but the prefix part or the extension part are different is every way OK. If the checking Name in a level is containing these pieces it generates a unique candidateName.
    ''' <div class="alert alert-info"> For more information see the <a href="UserManual/developers-guide/namechecking.html">Name Checking chapter</a> in the Developers Guide pages.</div>
    ''' Checking Name White: Checking a name if the names in the levels are excactly the same.
    ''' Checking Name Windows Like: Its using in the Windows Explorer, checking if these is the original name, the parsing name, or an other same parsing name and different suffixes. ( ... (1), ... (2), ... (3), etc...)
    ''' </remarks>
    Public Shared Function CheckNameLikeInWindows(ByVal provider As Provider, ByVal organizationalUnitId As Integer, ByVal parentId As Integer, ByVal nodeType As NodeType, ByVal parentType As NodeType, _
                                ByVal name As String, ByVal extension As String, ByRef candidateName As String, _
                                ByVal checkNameAction As CheckNameActionType, Optional ByVal relativePath As String = "") As Boolean
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        Dim result As String = provider.OrganizationalUnit.CheckNameLikeInWindows(organizationalUnitId, parentId, nodeType, parentType, name, extension, candidateName, relativePath, checkNameAction)
        ' The provider takes checkNameAction after relativePath, which is the reverse of this
        ' method's parameter order. Keep the two orders apart when editing either side.
        Dim resultAsArray() As String = result.Split(Chr(1))
        Return CBool(resultAsArray(0))
    End Function

    Public Shared Function IsParentDiscarded(ByVal provider As Provider, ByVal id As Integer, ByVal nodeType As NodeType) As Boolean
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        Return provider.OrganizationalUnit.IsParentDiscarded(id, nodeType)
    End Function

    Public Shared Function ValidateNewName(ByVal checkNameValidatorArgs As IInputTextValidatorArgs) As Boolean

        ' Missing arguments, or AdditionalArguments of any other type, make the validator return
        ' False instead of throwing. The provider is never reached in that case.
        If checkNameValidatorArgs Is Nothing OrElse checkNameValidatorArgs.AdditionalArguments Is Nothing OrElse Not TypeOf checkNameValidatorArgs.AdditionalArguments Is CheckNameAddtionalArguments Then Return False
        Dim checkNameArgsObject As CheckNameAddtionalArguments = DirectCast(checkNameValidatorArgs.AdditionalArguments, CheckNameAddtionalArguments)

        Dim provider = checkNameArgsObject.Provider
        Dim organizationalUnitId = checkNameArgsObject.OrganizationalUnitId
        Dim parentOrganizationalUnitId = checkNameArgsObject.ParentId
        Dim nodeType = checkNameArgsObject.NodeType
        Dim parentType = checkNameArgsObject.ParentType
        Dim name = checkNameValidatorArgs.InputedText
        Dim extension = checkNameArgsObject.Extension
        Dim copyPrompt = checkNameArgsObject.CopyPrompt
        Dim result As Boolean

        ' CheckNameArgsObject.CandidateName is a writable property passed ByRef, so Visual Basic
        ' copies the provider's candidate back into it after the call. A ReadOnly property here
        ' would drop that value without any error. The validator returns the negation of
        ' CheckName's first field, and relativePath defaults to "".
        result = Not CheckName(provider, organizationalUnitId, _
                 parentOrganizationalUnitId, nodeType, parentType, _
                 name, extension, copyPrompt, checkNameArgsObject.CandidateName)
        Return result
    End Function
    ''' <summary>
    ''' Creates a new empty OrganizationalUnit object
    ''' </summary>
    ''' <returns>A new empty OrganizationalUnit object</returns>
    ''' <remarks>
    ''' The function is equivalent with the New() constructor.
    ''' </remarks>
    Public Shared Function Create(ByVal provider As Provider) As OrganizationalUnit
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        Return New OrganizationalUnit(provider)
    End Function

    Public Shared Function InUse(ByVal provider As Provider, ByVal organizationalUnitId As Integer) As Boolean
        ' The same order as in LoadById: id 0 returns False even with a Nothing provider, and
        ' negative ids throw.
        If organizationalUnitId = 0 Then Return False
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        If organizationalUnitId <= 0 Then Throw New ArgumentOutOfRangeException("OrganizationalUnitId", organizationalUnitId, "The parameter has the value of 0 or below")

        Return provider.OrganizationalUnit.InUse(organizationalUnitId)
    End Function

    ''' <summary>
    ''' Loads the object from the database
    ''' </summary>
    ''' <param name="provider">The current GartaNia.Fundamentals.Model.Provider object</param>
    ''' <param name="OrganizationalUnitId">The ID of the OrganizationalUnit object to load</param>
    ''' <returns>A OrganizationalUnit object based on the data loaded from the database, Nothing possible!</returns>
    ''' <remarks>
    ''' If the parameters has the value of 0, the function returns nothing!
    ''' </remarks>
    Public Shared Function LoadById(ByVal provider As Provider, ByVal OrganizationalUnitId As Integer, Optional logAction As Boolean = False) As OrganizationalUnit
        ' 0 is tested before the provider, so LoadById(Nothing, 0) returns Nothing without
        ' throwing. Only negative ids reach the range check.
        If OrganizationalUnitId = 0 Then Return Nothing

        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        If OrganizationalUnitId <= 0 Then Throw New ArgumentOutOfRangeException("OrganizationalUnitId", OrganizationalUnitId, "The parameter has the value of 0 or below")

        Return provider.OrganizationalUnit.LoadById(OrganizationalUnitId, logAction)
    End Function

    ''' <summary>
    ''' Loads the root OrganizationalUnit object from the database.
    ''' </summary>
    ''' <param name="provider">The current GartaNia.Fundamentals.Model.Provider object</param>
    ''' <returns>A OrganizationalUnit object based on the data loaded from the database, Nothing possible!</returns>
    ''' <remarks>
    ''' The root OrganizationalUnit always has an ID of 1.
    ''' Returns false if the the root OrganizationalUnit Does not exist.
    ''' </remarks>
    Public Shared Function LoadRoot(ByVal provider As Provider) As OrganizationalUnit
        If provider Is Nothing Then Throw New ArgumentNullException("provider")

        Return provider.OrganizationalUnit.LoadRoot
    End Function

    ''' <summary>
    ''' Moves the OrganizationalUnit to a new parent.
    ''' </summary>
    ''' <param name="provider">The provider for accessing the OrganizationalUnit subsystem.</param>
    ''' <param name="organizationalUnitId">The id of the source OrganizationalUnit entity.</param>
    ''' <param name="moveToId">The id of the new parent entity.</param>
    ''' <remarks>The entity is fully handled inside the moveTo parent entity.</remarks>
    Public Shared Sub Move(ByVal provider As Provider, ByVal organizationalUnitId As Integer, ByVal moveToId As Integer)
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        ' The source id is validated before moveToId. An empty string is passed as the provider's
        ' third argument, as in the instance Move.
        If organizationalUnitId <= 0 Then Throw New ArgumentOutOfRangeException("organizationalUnitId", "Parameter must be greater than zero")
        If moveToId <= 0 Then Throw New ArgumentOutOfRangeException("moveToId", "Parameter must be greater than zero")

        provider.OrganizationalUnit.Move(organizationalUnitId, moveToId, "")
    End Sub


    ''' <summary>
    ''' Deletes an OrganizationalUnit entity and all its sub items.
    ''' </summary>
    ''' <param name="provider">The provider for accessing the OrganizationalUnits subsystem.</param>
    ''' <param name="organizationalUnitId">The id of the OrganizationalUnit entity.</param>
    Public Shared Sub Delete(ByVal provider As Provider, ByVal organizationalUnitId As Integer)
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        If organizationalUnitId <= 0 Then Throw New ArgumentOutOfRangeException("organizationalUnitId", organizationalUnitId, "The parameter has the value of 0 or below")

        provider.OrganizationalUnit.Delete(organizationalUnitId)
    End Sub

    ''' <summary>
    ''' Checks if the given item has any properties changed that would result in reindexing of that item.
    ''' </summary>
    ''' <param name="provider">The GartaNia provider object.</param>
    ''' <param name="tableId">The table id of the entity to handle.</param>
    ''' <param name="recordId">The id of the entity to handle</param>
    Public Shared Function IsNeedsIndexing(provider As Provider, tableId As Integer, recordId As Integer) As Boolean
        ' Only recordId is range-checked. tableId is a plain Integer here and is forwarded
        ' unchanged.
        If provider Is Nothing Then Throw New ArgumentNullException("provider")

        If recordId <= 0 Then Throw New ArgumentOutOfRangeException("recordId", "Parameter must be greater than zero")

        Return provider.OrganizationalUnit.IsNeedsIndexing(tableId, recordId)
    End Function

    ''' <summary>
    ''' Loads all the OrganizationalUnits of a given parent entity.
    ''' </summary>
    ''' <param name="provider">The provider object.</param>
    ''' <param name="parentId">This is the parent object Id.</param>
    ''' <param name="useDefaultSorting"></param>
    ''' <returns>A list of OrganizationalUnits of that parent entity.</returns>
    Public Shared Function LoadLevel(provider As Provider, parentId As Integer, useDefaultSorting As Boolean) As GartaNiaObjectList(Of OrganizationalUnit)
        If provider Is Nothing Then Throw New ArgumentNullException("provider")

        ' parentId is forwarded unchecked. Only a Nothing provider is rejected.
        Return provider.OrganizationalUnit.LoadLevel(parentId, useDefaultSorting)
    End Function

    ''' <summary>
    ''' Saves a sorting order.
    ''' </summary>
    ''' <param name="provider">This is the GartaNia provider object.</param>
    ''' <param name="items">This is the list of items to save the sorting to.</param>
    ''' <remarks>This is not a full save as only the Sorting property is saved. When successful the OrganizationalUnitIde of each entity in the list will be set.</remarks>
    Public Shared Function SaveSorting(provider As Provider, items As GartaNiaObjectList(Of OrganizationalUnit)) As Boolean

        If provider Is Nothing Then Throw New ArgumentNullException("provider")

        ' items is forwarded unchecked. Only a Nothing provider is rejected.
        Return provider.OrganizationalUnit.SaveSorting(items)
    End Function

#End Region

#Region " Serialization "
    ''' <summary>
    ''' Returns a XmlElement of the object
    ''' </summary>
    ''' <param name="parentElement">The parent XmlElement</param>
    ''' <returns>A XmlElement representating the object.</returns>
    ''' <remarks>
    ''' The element will be a child of the parentElement.
    ''' </remarks>
    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
        Dim element As System.Xml.XmlElement = MyBase.ToXml(parentElement)

        SetAttribute(element, "id", _OrganizationalUnitId)
        SetAttribute(element, "name", _Name)
        SetAttribute(element, "description", _Description)
        SetAttribute(element, "sort", _Sort)

        SetAttribute(element, "guid", _Guid)

        SetAttribute(element, "created", _Created)
        SetAttribute(element, "createdBy", _CreatedBy)
        SetAttribute(element, "createdByName", _CreatedBy_Name)
        SetAttribute(element, "createdByDisplayName", _CreatedBy_DisplayName)

        SetAttribute(element, "lastEdited", _LastEdited)
        SetAttribute(element, "lastEditedBy", _LastEditedBy)
        SetAttribute(element, "lastEditedByName", _LastEditedBy_Name)
        ' Attribute names are case-sensitive and must match FromXml exactly. This one starts with
        ' a capital L on both sides, unlike its neighbours.
        SetAttribute(element, "LastEditedByDisplayName", _LastEditedBy_DisplayName)

        SetAttribute(element, "parentId", _ParentId)

        SetAttribute(element, "path", _Path)
        SetAttribute(element, "columnView", _ColumnView)
        ' The property is written as raw text, so the font survives XML only as this string.
        SetAttribute(element, "treeNodeFontString", TreeNodeFontString)

        SetAttribute(element, "sorting", Sorting)
        SetAttribute(element, "tag", Tag)
        Return element
    End Function

    ''' <summary>
    ''' Loads the object from the XML
    ''' </summary>
    ''' <param name="provider">The current provider object</param>
    ''' <param name="currentElement">The current XmlElement to process</param>
    ''' <returns>The OrganizationalUnit object</returns>
    ''' <remarks>
    ''' If the current element has an other name than the class name, an ArgumentException will be thrown.
    ''' </remarks>
    Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As OrganizationalUnit

        ' The tag must equal the class name exactly, case included.
        If currentElement.Name <> GetType(OrganizationalUnit).Name Then
            Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. " & _
                "Was {1}.", GetType(OrganizationalUnit).Name, currentElement.Name))
        End If

        Dim retval As OrganizationalUnit = New OrganizationalUnit(provider)
        With retval
            ' The primary key is stored under "id", not "organizationalUnitId".
            .OrganizationalUnitId = GetInteger(currentElement, "id")
            .Name = GetString(currentElement, "name")
            .Description = GetString(currentElement, "description")
            .Sort = GetDouble(currentElement, "sort")

            .Guid = GetString(currentElement, "guid")

            .Created = GetDate(currentElement, "created")
            .CreatedBy = GetInteger(currentElement, "createdBy")
            .CreatedBy_Name = GetString(currentElement, "createdByName")
            .CreatedBy_DisplayName = GetString(currentElement, "createdByDisplayName")

            .LastEdited = GetDate(currentElement, "lastEdited")
            .LastEditedBy = GetInteger(currentElement, "lastEditedBy")
            .LastEditedBy_Name = GetString(currentElement, "lastEditedByName")
            .LastEditedBy_DisplayName = GetString(currentElement, "LastEditedByDisplayName")

            .ParentId = GetInteger(currentElement, "parentId")

            ' path, columnView, sorting and tag may be absent. Each is read only when present, so
            ' a missing one leaves Nothing for strings and 0 for ColumnView and Sorting.
            If currentElement.Attributes("path") IsNot Nothing Then .Path = GetString(currentElement, "path")
            If currentElement.Attributes("columnView") IsNot Nothing Then .ColumnView = GetInteger(currentElement, "columnView")
            .TreeNodeFontString = GetString(currentElement, "treeNodeFontString")

            If currentElement.Attributes("sorting") IsNot Nothing Then .Sorting = GetInteger(currentElement, "sorting")
            If currentElement.Attributes("tag") IsNot Nothing Then .Tag = GetString(currentElement, "tag")


        End With

        Return retval
    End Function

#End Region

    ''' <summary>
    ''' Create a link for DNO info
    ''' </summary>
    Public Shared Function CreateLinkToDNO(provider As Provider, OUId As Integer, action As TypeDNOShortcutAction) As String
        ' NameOf keeps the parameter name in the exception in step if provider is renamed.
        If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))
        Return provider.OrganizationalUnit.CreateLinkToDNO(OUId, action)
    End Function

    ''' <summary>
    ''' Gets the unique primary Id of the OrganizationalUnit table.
    ''' </summary>
    Public Function GetPrimaryKey() As Integer Implements IEditableObject.GetPrimaryKey
        ' Returns 0 for an object that has not been saved.
        Return OrganizationalUnitId
    End Function

    ''' <summary>
    ''' Decides if the Organizational Unit already in the DB or or not.
    ''' </summary>
    Public Function ObjectIsCreated() As Boolean Implements IEditableObject.ObjectIsCreated
        Return OrganizationalUnitId <> 0
    End Function

    Public Class CheckNameAddtionalArguments

        ''' <summary>
        ''' candidateName is ByRef, but the constructor only copies its current value into
        ''' CandidateName. Later changes to the caller's variable and to this property are not
        ''' linked.
        ''' </summary>
        Sub New(provider As Provider, organizationalUnitId As Integer, parentId As Integer, nodeType As NodeType, parentType As NodeType,
                extension As String, copyPrompt As String, ByRef candidateName As String)
            _Provider = provider
            _OrganizationalUnitId = organizationalUnitId
            _ParentId = parentId
            _NodeType = nodeType
            _ParentType = parentType
            _Extension = extension
            _CopyPrompt = copyPrompt
            _CandidateName = candidateName
        End Sub

        Public ReadOnly Property Provider As Provider
        Public ReadOnly Property OrganizationalUnitId As Integer
        Public ReadOnly Property ParentId As Integer
        Public ReadOnly Property NodeType As NodeType
        Public ReadOnly Property ParentType As NodeType
        ''' <summary>
        ''' Extension and CandidateName are writable, and the remaining arguments are fixed at
        ''' construction.
        ''' </summary>
        Public Property Extension As String
        Public ReadOnly Property CopyPrompt As String
        Public Property CandidateName As String
    End Class

    ''' <summary>
    ''' This pairs the typed text with CheckNameAddtionalArguments so that ValidateNewName can read
    ''' both through IInputTextValidatorArgs.
    ''' </summary>
    Public Class CheckNameValidatorArgs : Implements IInputTextValidatorArgs
        Sub New(name As String, checkNameArguments As CheckNameAddtionalArguments)
            InputedText = name
            AdditionalArguments = checkNameArguments
        End Sub


        Public Property AdditionalArguments As Object Implements IInputTextValidatorArgs.AdditionalArguments

        Public Property InputedText As String Implements IInputTextValidatorArgs.InputedText

    End Class

End Class
End Namespace
