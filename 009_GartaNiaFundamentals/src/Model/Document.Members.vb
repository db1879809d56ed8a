Namespace Model
    ''' <summary>
    ''' The interface members of Document that its other pieces leave out, backed by the fields
    ''' Document.vb declares; written like the same members of File.
    ''' </summary>
    Partial Public Class Document

        Public Function GetPrimaryKey() As Integer Implements Interfaces.Designer.IEditableObject.GetPrimaryKey
            Return _Id
        End Function

        Public Function ObjectIsCreated() As Boolean Implements Interfaces.Designer.IEditableObject.ObjectIsCreated
            Return _Id <> 0
        End Function

        ''' <summary>
        ''' The given list replaces all parts; only the parts are saved.
        ''' </summary>
        Public Sub SaveParts(parts As GartaNiaObjectList(Of Part.Part)) Implements Interfaces.IObjectWithParts.SaveParts
            PartList.Clear()
            PartList.AddRange(parts)
            Save(True, False, False, True)
        End Sub

        Public Property PermissionRootTableId As Enums.TableId Implements Interfaces.IObjectWithPermissions.PermissionRootTableId
            Get
                Return _PermissionRootTableId
            End Get
            Set(value As Enums.TableId)
                _PermissionRootTableId = value
            End Set
        End Property

        Public Property PermissionRootRecordId As Integer Implements Interfaces.IObjectWithPermissions.PermissionRootRecordId
            Get
                Return _PermissionRootRecordId
            End Get
            Set(value As Integer)
                _PermissionRootRecordId = value
            End Set
        End Property

        Public Property PermissionsDisconnected As Boolean Implements Interfaces.IObjectWithPermissions.PermissionsDisconnected
            Get
                Return _PermissionsDisconnected
            End Get
            Set(value As Boolean)
                _PermissionsDisconnected = value
            End Set
        End Property

        Public Property ApplicationName As String Implements Interfaces.IAddigionalLogArgumentsSupport.ApplicationName
            Get
                Return _ApplicationName
            End Get
            Set(value As String)
                _ApplicationName = value
            End Set
        End Property

        Public Property SourceId As Integer Implements Interfaces.IAddigionalLogArgumentsSupport.SourceId
            Get
                Return _SourceId
            End Get
            Set(value As Integer)
                _SourceId = value
            End Set
        End Property


        ''' <summary>
        ''' Writes the content of the document's version to destinationPath (ByRef: the path
        ''' actually written comes back), as DocumentContent.GetContent does; progress is shown
        ''' through showProgress and hideProgress when given.
        ''' </summary>
        Private Shared Function GetContent(provider As Provider, documentId As Integer, versionId As Integer, ByRef destinationPath As String,
                                           Optional showProgress As Action(Of String) = Nothing, Optional hideProgress As Action = Nothing,
                                           Optional mergeDocument As Boolean = False, Optional keepReadOnly As Boolean = False) As Boolean
            Return DocumentContent.GetContent(provider, documentId, versionId, destinationPath, showProgress, hideProgress, mergeDocument, keepReadOnly)
        End Function


        ''' <summary>True when the date the content was taken is known (DateTaken holds a date).</summary>
        Public ReadOnly Property IsDateTakenDateFilled As Boolean
            Get
                Return DateTaken.HasValue AndAlso DateTaken.Value > GartaNia.Fundamentals.General.MIN_DATE
            End Get
        End Property

    End Class
End Namespace
