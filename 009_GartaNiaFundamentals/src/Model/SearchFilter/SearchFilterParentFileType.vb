' Restricts a search to items whose parent file has one of a chosen set of file types. ToFilter
' ORs one "fielddata_parentfiletype contains (id~~id)" clause per type. ToUserFriendlyFilter lists
' the type names under a localized label. ToXml and FromXml persist the position, the removable
' flag and the list under "fileTypeList". Clear empties the list without replacing it.
Imports System.Xml
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.SearchFilter

    Public Class SearchFilterParentFileType
        Inherits SearchFilterItem

#Region "Constructors"

        Friend Sub New(provider As Provider)
            MyBase.New(provider)
            ' Creates the list up front, so a new filter serializes an empty "fileTypeList" rather
            ' than omitting it.
            _FileTypeList = New GartaNiaObjectList(Of FileType)
        End Sub

        ''' <summary>
        ''' Public factory behind the Friend constructor. Throws ArgumentNullException for a Nothing
        ''' provider.
        ''' </summary>
        Public Shared Function Create(provider As Provider) As SearchFilterParentFileType
            If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))
            Return New SearchFilterParentFileType(provider)

        End Function

#End Region

        Private _FileTypeList As GartaNiaObjectList(Of FileType)
        Public Property FileTypeList As GartaNiaObjectList(Of FileType)
            Get
                ' Re-creates the list if the setter stored Nothing, so this property never returns
                ' Nothing.
                If _FileTypeList Is Nothing Then _FileTypeList = New GartaNiaObjectList(Of FileType)
                Return _FileTypeList
            End Get
            Set(ByVal value As GartaNiaObjectList(Of FileType))
                _FileTypeList = value
            End Set
        End Property

#Region "SearchFilterItem Members"

        ''' <summary>
        ''' Reads the field directly, so a list set to Nothing or left empty gives an empty string.
        ''' Example: types 2 and 4 give "((fielddata_parentfiletype contains (2~~2)) or
        ''' (fielddata_parentfiletype contains (4~~4)))".
        ''' </summary>
        Default Public Overrides ReadOnly Property ToFilter(ByVal skipXFilter As Boolean, ByVal noiseWords As List(Of String)) As String
            Get
                Dim idList As String = String.Empty
                Dim str As String = String.Empty
                Dim strFilter As String = String.Empty
                If _FileTypeList IsNot Nothing Then

                    If _FileTypeList.Count = 0 Then
                        Return String.Empty
                    Else

                        For Each item In _FileTypeList
                            strFilter = "(fielddata_parentfiletype contains (" & item.FileTypeId & "~~" & item.FileTypeId & "))"
                            str = str & strFilter & " or "
                        Next

                        ' Trim works on the character set space, 'o' and 'r', not the word " or ".
                        ' It strips only the trailing separator because each clause ends with ")".
                        str = str.Trim(" or ".ToCharArray())
                        ' The list is non-empty at this point, so the wrapped result always holds
                        ' at least one clause.
                        str = "(" & str & ")"

                    End If
                End If

                Return str
            End Get
        End Property

        ''' <summary>
        ''' An empty list returns Nothing, while a list that is Nothing produces an entry with an
        ''' empty item string. Names are joined with "; ", and the last one keeps its separator.
        ''' </summary>
        Public Overrides ReadOnly Property ToUserFriendlyFilter As List(Of FilterItem)
            Get
                Dim items As String = String.Empty

                If _FileTypeList IsNot Nothing Then

                    If _FileTypeList.Count = 0 Then
                        Return Nothing
                    Else

                        For Each item In _FileTypeList
                            items = items & item.Name & "; "
                        Next

                    End If
                End If
                ' This label is resolved with the Provider passed in. The other filters here call
                ' GetLabel without it.
                ToUserFriendlyFilter = FilterItem.CreateArrayFromItem(Label.GetLabel("@FileType_FileType", Provider), items)
            End Get
        End Property

#End Region

#Region "Serialization"

        Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
            Dim filterElement = MyBase.ToXml(parentElement)
            SetAttribute(filterElement, "filterPosition", FilterPosition)
            SetAttribute(filterElement, "removable", Removable)
            If _FileTypeList IsNot Nothing Then _FileTypeList.ToXml(filterElement, "fileTypeList")
            Return filterElement
        End Function

        ''' <summary>
        ''' The position and removable attributes are optional. The list is read through
        ''' provider.FileType and overwrites the one the constructor created. A Nothing
        ''' currentElement raises NullReferenceException.
        ''' </summary>
        Public Shared Function FromXml(provider As Provider, currentElement As XmlElement) As SearchFilterParentFileType
            If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))
            Dim filter As New SearchFilterParentFileType(provider)

            If currentElement.Attributes("filterPosition") IsNot Nothing Then
                filter.FilterPosition = GetInteger(currentElement, "filterPosition")

            End If
            If currentElement.Attributes("removable") IsNot Nothing Then
                filter.Removable = GetBoolean(currentElement, "removable")

            End If
            filter._FileTypeList = GartaNiaObjectList(Of FileType).FromXml(provider.FileType, currentElement, "fileTypeList")
            Return filter

        End Function

#End Region

        ''' <summary>Resets all internal variables to their default value.</summary>
        Public Overrides Sub Clear()

            ' Clears in place, so a list obtained earlier through FileTypeList is emptied as well.
            If _FileTypeList IsNot Nothing Then
                _FileTypeList.Clear()

            End If

        End Sub

    End Class

End Namespace
