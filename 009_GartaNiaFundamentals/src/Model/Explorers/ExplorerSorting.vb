' Holds a sort setting, a column and a direction, for a record and node type, together with its
' XML form and its persistence through provider.ExplorerSorting. Key joins RecordId and NodeType
' into one lookup string. SaveSorting takes a column descriptor and maps mandatory built-in
' columns to grid column names through GetDataGridViewColumnByMandatoryExplorerViewColumn. It then
' sets Column and Direction and saves, and the instance Save stores the returned id on the object
' so that a later Save or Delete on it uses that id.
Imports System.ComponentModel
Imports System.Xml
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Exceptions
Imports GartaNia.Fundamentals.Model.Explorers
Imports GartaNia.Fundamentals.Enums.Designer

Namespace Model.Explorers

    Public Class ExplorerSorting : Inherits GartaNiaObject

        ''' <summary>
        ''' Friend, so code in the same assembly can build an instance directly without going
        ''' through Create's null check on provider.
        ''' </summary>
        Friend Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Private _ExplorerSortingId As Integer
        Public Property ExplorerSortingId() As Integer
            Get
                Return Me._ExplorerSortingId
            End Get
            Set(ByVal value As Integer)
                Me._ExplorerSortingId = value
            End Set
        End Property

        Private _RecordId As Integer
        Public Property RecordId() As Integer
            Get
                Return Me._RecordId
            End Get
            Set(ByVal value As Integer)
                Me._RecordId = value
            End Set
        End Property

        Private _NodeType As NodeType
        Public Property NodeType() As NodeType
            Get
                Return Me._NodeType
            End Get
            Set(ByVal value As NodeType)
                Me._NodeType = value
            End Set
        End Property

        Private _UserId As Integer
        Public Property UserId() As Integer
            Get
                Return Me._UserId
            End Get
            Set(ByVal value As Integer)
                Me._UserId = value
            End Set
        End Property

        Public Const ColumnMaxLength As Integer = 200
        Private _Column As String
        Public Property Column() As String
            Get
                Return Me._Column
            End Get
            Set(ByVal value As String)
                Me._Column = value
            End Set
        End Property

        Private _Direction As ListSortDirection
        Public Property Direction() As ListSortDirection
            Get
                Return Me._Direction
            End Get
            Set(ByVal value As ListSortDirection)
                Me._Direction = value
            End Set
        End Property

        ''' <summary>
        ''' For example, RecordId 42 gives "42_" followed by NodeType.ToString(), which is the
        ''' member name, or the bare number if the value has no named member.
        ''' </summary>
        Public ReadOnly Property Key() As String
            Get
                Return RecordId.ToString & "_" & NodeType.ToString
            End Get
        End Property

        Public Shared Function Create(ByVal provider As Provider) As ExplorerSorting
            If provider Is Nothing Then
                Throw New System.ArgumentNullException("provider")
            End If
            Return New ExplorerSorting(provider)
        End Function

        ''' <summary>
        ''' NodeType and Direction are written as integers; for ListSortDirection that is 0 for
        ''' Ascending and 1 for Descending, the numbers FromXml casts back.
        ''' </summary>
        Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
            Dim element As XmlElement = MyBase.ToXml(parentElement)
            SetAttribute(element, "explorerSortingId", Me.ExplorerSortingId)
            SetAttribute(element, "recordId", Me.RecordId)
            SetAttribute(element, "nodeType", CInt(Me.NodeType))
            SetAttribute(element, "userId", Me.UserId)
            SetAttribute(element, "column", Me.Column)
            SetAttribute(element, "direction", CInt(Me.Direction))
            Return element
        End Function

        ''' <summary>
        ''' Searches only the direct children of parentElement for one named name and parses that
        ''' child's first child as the ExplorerSorting element; returns Nothing when there is no
        ''' such child or none has an element as its first child.
        ''' </summary>
        Public Overloads Shared Function FromXml(ByVal provider As Provider, ByVal parentElement As XmlElement, ByVal name As String) As ExplorerSorting
            If parentElement.HasChildNodes Then
                For Each child As XmlNode In parentElement.ChildNodes
                    If child.Name = name Then
                        ' TryCast gives Nothing for a non-element first child such as text, so the
                        ' loop moves on to any later child with the same name instead of failing.
                        Dim childElement As XmlElement = TryCast(child.FirstChild, XmlElement)
                        If childElement IsNot Nothing Then
                            Return FromXml(provider, childElement)
                        End If
                    End If
                Next
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' The element must be named "ExplorerSorting"; otherwise ArgumentException is thrown
        ''' before any attribute is read.
        ''' </summary>
        Public Overloads Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As XmlElement) As ExplorerSorting
            If currentElement.Name <> GetType(ExplorerSorting).Name Then
                Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", _
                    GetType(ExplorerSorting).Name, currentElement.Name))
            End If
            Return New ExplorerSorting(provider) With {
                .ExplorerSortingId = GetInteger(currentElement, "explorerSortingId"),
                .RecordId = GetInteger(currentElement, "recordId"),
                .NodeType = CType(GetInteger(currentElement, "nodeType"), NodeType),
                .UserId = GetInteger(currentElement, "userId"),
                .Column = GetString(currentElement, "column"),
                .Direction = CType(GetInteger(currentElement, "direction"), ListSortDirection)}
        End Function

        Public Overrides Sub Reload()
        End Sub

        ''' <summary>
        ''' Returns the provider's result without assigning it to the object's ExplorerSortingId
        ''' here, unlike the instance Save.
        ''' </summary>
        Public Shared Function Save(ByVal provider As Provider, ByVal explorerSorting As ExplorerSorting) As Integer
            If provider Is Nothing Then
                Throw New System.ArgumentNullException("provider")
            End If
            Return provider.ExplorerSorting.Save(explorerSorting)
        End Function

        ''' <summary>
        ''' Stores the id returned by the provider back on this object, so later Save and Delete
        ''' calls on the same instance refer to that stored record.
        ''' </summary>
        Public Function Save() As Integer
            Me.ExplorerSortingId = Me.Provider.ExplorerSorting.Save(Me)
            Return Me.ExplorerSortingId
        End Function

        Public Shared Sub Delete(ByVal provider As Provider, ByVal Id As Integer)
            If (provider Is Nothing) Then
                Throw New System.ArgumentNullException("provider")
            End If
            provider.ExplorerSorting.Delete(Id)
        End Sub

        ''' <summary>
        ''' Deletes by the current ExplorerSortingId, which is the value Save or loading from the
        ''' provider or XML put there.
        ''' </summary>
        Public Sub Delete()
            Me.Provider.ExplorerSorting.Delete(Me.ExplorerSortingId)
        End Sub

        Public Shared Function Load(ByVal provider As Provider, ByVal recordId As Integer, ByVal nodeType As NodeType) As ExplorerSorting
            If provider Is Nothing Then
                Throw New System.ArgumentNullException("provider")
            End If
            Return provider.ExplorerSorting.Load(recordId, nodeType)
        End Function

        ''' <summary>
        ''' Mandatory columns are always mapped as for a document explorer view, whatever view the
        ''' descriptor came from; other columns use the descriptor's Name. A Sorting value other
        ''' than Asc or Desc leaves Direction as it was, and the sorting is saved either way. If
        ''' mapping fails, Column becomes "" or Nothing and is saved as such.
        ''' </summary>
        Public Sub SaveSorting(explorerColumnDescriptor As ExplorerColumnDescriptor)
            Dim columnName As String = ""
            If explorerColumnDescriptor.Mandatory Then
                columnName = GetDataGridViewColumnByMandatoryExplorerViewColumn(explorerColumnDescriptor.ValuePattern, ExplorerView.ExplorerViewType.DocumentExplorer)
            Else
                columnName = explorerColumnDescriptor.Name
            End If
            Column = columnName
            Select Case explorerColumnDescriptor.Sorting
                Case SortMode.Asc
                    Direction = ListSortDirection.Ascending
                Case SortMode.Desc
                    Direction = ListSortDirection.Descending
            End Select
            Me.Save()
        End Sub

        ''' <summary>
        ''' Strips square brackets and parses the rest as a BuiltInField, ignoring case. For example
        ''' "[name]" becomes "name", parses to BuiltInField.Name and gives
        ''' "ItemNameDataGridViewTextBoxColumn" for DocumentExplorer or "ContactDisplayNameDGVTBC"
        ''' for AddressBook. Version gives "Version" for any view type.
        ''' </summary>
        Public Shared Function GetDataGridViewColumnByMandatoryExplorerViewColumn(ByVal explorerColumnField As String, ByVal explorerViewType As ExplorerView.ExplorerViewType) As String
            Dim columName As String
            Try
                Dim mandatoryBuiltInField As BuiltInField
                mandatoryBuiltInField = CType([Enum].Parse(GetType(BuiltInField), explorerColumnField.Replace("[", "").Replace("]", ""), True), BuiltInField)
                Select Case mandatoryBuiltInField
                    Case BuiltInField.Type
                        If explorerViewType = ExplorerView.ExplorerViewType.DocumentExplorer Then
                            columName = "ItemTypeDataGridViewTextBoxColumn"
                            Exit Select
                        ElseIf explorerViewType = ExplorerView.ExplorerViewType.AddressBook Then
                            columName = "ContactIconDGVImageColumn"
                            Exit Select
                        End If
                    Case BuiltInField.Attachments
                        If explorerViewType = ExplorerView.ExplorerViewType.DocumentExplorer Then
                            columName = "Attachments"
                            Exit Select
                        ElseIf explorerViewType = ExplorerView.ExplorerViewType.AddressBook Then
                            columName = "ExistsChildPersonImageDGVImageColumn"
                            Exit Select
                        End If
                    Case BuiltInField.Name
                        If explorerViewType = ExplorerView.ExplorerViewType.DocumentExplorer Then
                            columName = "ItemNameDataGridViewTextBoxColumn"
                            Exit Select
                        ElseIf explorerViewType = ExplorerView.ExplorerViewType.AddressBook Then
                            columName = "ContactDisplayNameDGVTBC"
                            Exit Select
                        End If
                    Case BuiltInField.State
                        If explorerViewType = ExplorerView.ExplorerViewType.DocumentExplorer Then
                            columName = "Status"
                            Exit Select
                        ElseIf explorerViewType = ExplorerView.ExplorerViewType.AddressBook Then
                            columName = "IsSynchronized"
                            Exit Select
                        End If
                    Case BuiltInField.Version
                        columName = "Version"
                        Exit Select
                    Case BuiltInField.WFStatus

                End Select
            Catch ex As Exception
                ' Enum.Parse throws for a name that is not a BuiltInField member, and Replace
                ' throws on a Nothing field; both are caught here, so the result is String.Empty.
                columName = String.Empty
            End Try

            ' A field that parses but matches no case, or a view type other than the two tested,
            ' leaves columName unassigned, so Nothing is returned rather than String.Empty.
            Return columName
        End Function
    End Class

End Namespace
