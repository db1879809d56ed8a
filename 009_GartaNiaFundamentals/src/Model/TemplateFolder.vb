' Describes a template folder by id, name, description and a parent given as id plus node type,
' and routes persistence through provider.TemplateFolder. Shared methods validate the provider and
' forward to it, Save copies a returned id back, and ToNodeBase turns the folder into a
' Nodes.TemplateFolder. InUse runs its query on a cloned provider when given a web service
' provider, disposing only that clone.
Imports GartaNia.Fundamentals.Enums
Imports System.Xml
Imports GartaNia.Fundamentals.Model.Providers
Imports GartaNia.Fundamentals.Model.Nodes

Namespace Model
Public Class TemplateFolder
        Inherits GartaNiaObject

#Region "Data"

        Public Property Id As Integer

        Public Const NameMaxLength As Integer = 255
        Public Property Name As String

        Public Property ParentId As Integer
        Public Property ParentType As NodeType

        Public Const DescriptionMaxLength As Integer = 255
        Public Property Description As String

        Public Shared Function Create(provider As Provider) As TemplateFolder
            Return New TemplateFolder(provider)
        End Function

        ''' <summary>
        ''' An id of 0 returns Nothing before the provider is checked; negative ids throw
        ''' ArgumentOutOfRangeException.
        ''' </summary>
        Public Shared Function LoadById(provider As Provider, templateFolderId As Integer) As TemplateFolder
            If templateFolderId = 0 Then
                Return Nothing
            End If
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            If templateFolderId <= 0 Then
                Throw New ArgumentOutOfRangeException("TemplateFolderId", templateFolderId, "The parameter has the value of 0 or below")
            End If

            Return provider.TemplateFolder.LoadById(templateFolderId)
        End Function

#End Region
#Region "Serialising to XML"

        Public Overrides Sub Reload()

        End Sub

        Public Overrides Function ToXml(ByVal parentElement As XmlElement) As XmlElement
            Dim element As XmlElement = MyBase.ToXml(parentElement)

            SetAttribute(element, "id", Me.Id)
            SetAttribute(element, "parentId", Me.ParentId)
            SetAttribute(element, "parentType", CInt(Me.ParentType))
            SetAttribute(element, "name", Me.Name)
            SetAttribute(element, "description", Me.Description)

            Return element
		End Function

		Public Shared Function FromXml(provider As Provider, currentElement As XmlElement) As TemplateFolder
            Dim result = New TemplateFolder(provider)
            With result
                .Id = GetInteger(currentElement, "id")

                .ParentId = GetInteger(currentElement, "parentId")
                .ParentType = CType(GetInteger(currentElement, "parentType"), NodeType)

                .Name = GetString(currentElement, "name")

                ' description is optional: without that attribute Description stays Nothing, while
                ' the other four attributes are read unconditionally.
                If currentElement.HasAttribute("description") Then
                    .Description = GetString(currentElement, "description")
                End If
            End With
            Return result
        End Function

#End Region
#Region "Methods"

        Public Shared Function InUse(provider As Provider, templateFolderId As Integer) As Boolean
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            ' A web service provider is cloned and the query runs on the clone; any other provider
            ' is used directly.
            Dim diffProvider As Provider = Nothing
            If TypeOf provider Is Providers.WebService.Provider Then
                diffProvider = DirectCast(provider, Providers.WebService.Provider).Clone()
            Else
                diffProvider = provider
            End If

            Dim result As Boolean = False
            Try
                ' If Clone returned Nothing, the query falls back to the caller's provider.
                If diffProvider Is Nothing = False Then
                    result = diffProvider.TemplateFolder.InUse(templateFolderId)
                Else
                    result = provider.TemplateFolder.InUse(templateFolderId)
                End If
            Finally
                ' Only a clone is disposed, whether the query succeeds or throws; the caller's
                ' provider is never disposed here.
                If diffProvider Is Nothing = False AndAlso diffProvider IsNot provider Then
                    diffProvider.Dispose()
                End If
            End Try
            diffProvider = Nothing
            Return result
        End Function

        ''' <summary>
        ''' Only the provider argument is validated; every check on the name and location is left to
        ''' provider.TemplateFolder.CheckName.
        ''' </summary>
        Public Shared Function CheckName(provider As Provider, templateFolderId As Integer, parentId As Integer, nodeType As NodeType, parentType As NodeType, name As String) As Boolean
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Return provider.TemplateFolder.CheckName(templateFolderId, parentId, nodeType, parentType, name)
        End Function

        ''' <summary>
        ''' A result of -1 from the provider leaves Id unchanged; any other value becomes the new
        ''' Id, and the result is returned either way.
        ''' </summary>
        Public Function Save() As Integer
            Dim Id As Integer = Me.Provider.TemplateFolder.Save(Me)
            If (Id <> -1) Then
                Me.Id = Id
            End If
            Return Id
        End Function

        Public Shared Sub Move(provider As Provider, moveTemplateFolderId As Integer, moveToId As Integer, moveToNodeType As NodeType)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            ' The target must be a template folder node type as judged by
            ' TemplateBase.IsTempleteFolderType; otherwise the exception names the type received.
            If Not Nodes.TemplateBase.IsTempleteFolderType(moveToNodeType) Then
                Throw New ArgumentOutOfRangeException("moveToNodeType", String.Format("Parameter must be TemplateFolder, it was called with NodeType {0}", moveToNodeType.ToString()))
            End If
            provider.TemplateFolder.Move(moveTemplateFolderId, moveToId, moveToNodeType)
        End Sub

        Public Shared Sub Delete(provider As Provider, templateFolderId As Integer)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            provider.TemplateFolder.Delete(templateFolderId)
        End Sub

        ''' <summary>
        ''' Maps ParentId to Parent and ParentType to NodeType, so the node's NodeType carries this
        ''' folder's ParentType value.
        ''' </summary>
        Public Overrides Function ToNodeBase() As NodeBase
            Return New Nodes.TemplateFolder(Me.Provider) With {
                        .Id = Me.Id,
                        .Name = Me.Name,
                        .Description = Me.Description,
                        .Parent = Me.ParentId,
                        .NodeType = Me.ParentType
                        }
        End Function

        ''' <summary>
        ''' Friend constructor: code outside the assembly obtains instances through Create, LoadById
        ''' or FromXml.
        ''' </summary>
        Friend Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

#End Region

    End Class

End Namespace
