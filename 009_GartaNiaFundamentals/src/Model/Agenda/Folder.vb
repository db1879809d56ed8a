' Models a named folder under a parent node given by ParentType and ParentId, with a sort position
' and a stored HasChildren flag. Folders come from Create, FromXml or LoadById. Saving, renaming,
' name checks, deletion and reordering go through shared methods, each of which requires a
' provider and delegates to provider.AgendaFolder. ToXml and FromXml write and read the same six
' attributes.
Option Strict On
Option Explicit On
Option Infer Off

Imports System.Xml

Namespace Model.Agenda

    Public Class Folder
        Inherits GartaNiaObject

#Region " Constructor "
        Friend Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

#End Region

#Region "Properties"
        Public Property Id() As Integer

        Public Property ParentType As Enums.NodeType
        Public Property ParentId As Integer

        ''' <summary>
        ''' Maximum length for Name, exposed for callers. The setter stores any value as given and
        ''' does not truncate it.
        ''' </summary>
        Public Const CONST_NAME_MAX_LENGTH As Integer = 255
        Private _Name As String
        ''' <summary>
        ''' The getter turns a Nothing backing value into an empty string and stores it, so Name
        ''' never returns Nothing, even right after being set to Nothing.
        ''' </summary>
        Public Property Name() As String
            Get
                If _Name Is Nothing Then
                    _Name = String.Empty
                End If

                Return _Name
            End Get
            Set(ByVal value As String)
                _Name = value
            End Set
        End Property

        Public Property Sorting As Integer

        ''' <summary>
        ''' This is a stored flag that is carried through XML. It is not computed from any children
        ''' in this class.
        ''' </summary>
        Public Property HasChildren() As Boolean

#End Region

#Region "Methods"

        ''' <summary>
        ''' Currently Reload of sub-object not supported.
        ''' </summary>
        Public Overrides Sub Reload()
        End Sub

#End Region

#Region " FactoryMethods "

        ''' <summary>
        ''' Create a FolderObject.
        ''' </summary>
        Public Shared Function Create(ByVal provider As Provider) As Folder
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return New Folder(provider)
        End Function

#End Region

#Region "XML"

        ''' <summary>
        ''' ParentType is written as its integer, and FromXml casts it back to NodeType.
        ''' </summary>
        Public Overrides Function ToXml(ByVal parentElement As XmlElement) As XmlElement
            Dim currentElement As XmlElement = MyBase.ToXml(parentElement)

            SetAttribute(currentElement, "id", Id)
            SetAttribute(currentElement, "parentType", CInt(ParentType))
            SetAttribute(currentElement, "parentId", ParentId)
            SetAttribute(currentElement, "name", Name)
            SetAttribute(currentElement, "sorting", Sorting)
            SetAttribute(currentElement, "hasChildren", HasChildren)

            Return currentElement
        End Function

        Public Shared Function FromXml(provider As Provider, currentElement As XmlElement) As Folder

            ' Requires an exact, case-sensitive match of the tag against Folder.
            If Not currentElement.Name = GetType(Folder).Name Then
                Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(Folder).Name, currentElement.Name))
            End If

            ' All six attributes are read unconditionally, mirroring ToXml; there is no optional
            ' attribute with a fallback default here.
            Return New Folder(provider) With {
                .Id = GetInteger(currentElement, "id"),
                .ParentType = CType(GetInteger(currentElement, "parentType"), Enums.NodeType),
                .ParentId = GetInteger(currentElement, "parentId"),
                .Name = GetString(currentElement, "name"),
                .Sorting = GetInteger(currentElement, "sorting"),
                .HasChildren = GetBoolean(currentElement, "hasChildren")
            }

        End Function

#End Region

#Region "Data Access"

        ''' <summary>
        ''' Returns the provider's integer result of saving the folder.
        ''' </summary>
        Public Shared Function Save(provider As Provider, folder As Folder) As Integer
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.AgendaFolder.Save(folder)
        End Function

        Public Shared Sub Delete(provider As Provider, id As Integer)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            provider.AgendaFolder.Delete(id)
        End Sub

        ''' <summary>
        ''' The name is checked in the context of the folder id and the parent given by parentType
        ''' and parentId. The Boolean comes straight from the provider.
        ''' </summary>
        Public Shared Function CheckName(provider As Provider, name As String, id As Integer, parentType As Enums.NodeType, parentId As Integer) As Boolean
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.AgendaFolder.CheckName(name, id, parentType, parentId)
        End Function

        Public Shared Sub UpdateName(provider As Provider, id As Integer, name As String)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            provider.AgendaFolder.UpdateName(id, name)
        End Sub

        ''' <summary>
        ''' Loads a single folder by id through the provider and returns the provider's result
        ''' unchanged.
        ''' </summary>
        Public Shared Function LoadById(provider As Provider, id As Integer) As Folder
            If provider Is Nothing Then
                Throw New ArgumentException("provider")
            End If

            Return provider.AgendaFolder.LoadById(id)
        End Function

        ''' <summary>
        ''' All three sort operations pass nodeType and id to the provider, which changes the stored
        ''' order. The Sorting value of folders already in memory is not updated here, so callers
        ''' that show an order need to reload after sorting.
        ''' </summary>
        Public Shared Sub SortAlphabetically(provider As Provider, nodeType As Enums.NodeType, id As Integer)
            If provider Is Nothing Then
                Throw New ArgumentException("provider")
            End If

            provider.AgendaFolder.SortAlphabetically(nodeType, id)
        End Sub

        Public Shared Sub SortMoveUp(provider As Provider, nodeType As Enums.NodeType, id As Integer)
            If provider Is Nothing Then
                Throw New ArgumentException("provider")
            End If

            provider.AgendaFolder.SortMoveUp(nodeType, id)
        End Sub

        Public Shared Sub SortMoveDown(provider As Provider, nodeType As Enums.NodeType, id As Integer)
            If provider Is Nothing Then
                Throw New ArgumentException("provider")
            End If

            provider.AgendaFolder.SortMoveDown(nodeType, id)
        End Sub

#End Region

    End Class

End Namespace
