' Restricts a search to items whose parent file has one of a chosen set of file statuses. ToFilter
' turns the status list into an OR of "fielddata_parentfilestatus contains (id~~id)" clauses. A
' status with id 0 stands for every status that LoadAllShownInFilters returns.
' ToUserFriendlyFilter lists the status names under a single label. ToXml and FromXml round-trip
' the position, the removable flag and the list under "fileStatusList". Clear empties the list in
' place.
Imports System.Xml
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.SearchFilter

    Public Class SearchFilterParentFileStatus
        Inherits SearchFilterItem

#Region "Constructors"

        Friend Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Public factory. It is the only public way to create the filter apart from FromXml, and
        ''' it rejects a Nothing provider with ArgumentNullException.
        ''' </summary>
        Public Shared Function Create(provider As Provider) As SearchFilterParentFileStatus
            If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))
            Return New SearchFilterParentFileStatus(provider)

        End Function

#End Region

        ''' <summary>
        ''' Starts as Nothing. Unlike the file-type and part filters, the constructor does not
        ''' create the list here.
        ''' </summary>
        Private _FileStatusList As GartaNiaObjectList(Of FileStatus)
        Public Property FileStatusList As GartaNiaObjectList(Of FileStatus)
            Get
                ' Creates the list on first read, so this property never returns Nothing. The
                ' field itself can still be Nothing if nothing has read the property or if the
                ' setter was given Nothing.
                If _FileStatusList Is Nothing Then _FileStatusList = New GartaNiaObjectList(Of FileStatus)
                Return _FileStatusList
            End Get
            Set(ByVal value As GartaNiaObjectList(Of FileStatus))
                _FileStatusList = value
            End Set
        End Property

#Region "SearchFilterItem Members"

        ''' <summary>
        ''' Reads the field, not the property. A list that is Nothing or empty therefore gives an
        ''' empty string. Example: statuses 5 and 7 give "((fielddata_parentfilestatus contains
        ''' (5~~5)) or (fielddata_parentfilestatus contains (7~~7)))".
        ''' </summary>
        Default Public Overrides ReadOnly Property ToFilter(ByVal skipXFilter As Boolean, ByVal noiseWords As List(Of String)) As String
            Get
                Dim idList As String = String.Empty
                Dim str As String = String.Empty
                Dim strFilter As String = String.Empty

                If _FileStatusList IsNot Nothing Then

                    If _FileStatusList.Count = 0 Then
                        Return String.Empty
                    Else

                        For Each status As FileStatus In _FileStatusList
                            ' An id of 0 replaces everything. Clauses already built for earlier
                            ' entries are discarded, every status that LoadAllShownInFilters
                            ' returns is added, and the loop stops. So [3, 0, 9] yields clauses
                            ' for all loaded statuses and ignores 3 and 9.
                            If status.FileStatusId = 0 Then
                                'Also Add All Filesstatus
                                strFilter = String.Empty
                                str = String.Empty
                                Dim allInstances = FileStatus.LoadAllShownInFilters(Me.Provider)
                                ' If no instances load, str has just been reset and the loop
                                ' stops, so the whole filter comes out as an empty string.
                                If allInstances Is Nothing Then Exit For
                                For Each item In allInstances
                                    strFilter = "(fielddata_parentfilestatus contains (" & item.FileStatusId & "~~" & item.FileStatusId & "))"
                                    str = str & strFilter & " or "
                                Next
                                Exit For
                            Else
                                strFilter = "(fielddata_parentfilestatus contains (" & status.FileStatusId & "~~" & status.FileStatusId & "))"
                                str = str & strFilter & " or "
                            End If

                        Next
                        ' Trim removes any of the characters space, 'o' and 'r' from both ends,
                        ' not the word " or ". This strips only the trailing separator because
                        ' every clause starts with "(" and ends with ")".
                        str = str.Trim(" or ".ToCharArray())
                        ' The length check keeps an all-status expansion that produced nothing
                        ' from becoming "()".
                        If str.Length > 0 Then str = "(" & str & ")"

                    End If
                End If

                Return str
            End Get
        End Property

        ''' <summary>
        ''' An empty list returns Nothing. A list that is Nothing still builds an entry, with an
        ''' empty item string. Each status name is followed by "; ", including the last.
        ''' </summary>
        Public Overrides ReadOnly Property ToUserFriendlyFilter As List(Of FilterItem)
            Get
                Dim items As String = String.Empty

                If _FileStatusList IsNot Nothing Then

                    If _FileStatusList.Count = 0 Then
                        Return Nothing
                    Else

                        For Each status In _FileStatusList
                            items = items & status.Status & "; "
                        Next

                    End If
                End If
                ToUserFriendlyFilter = FilterItem.CreateArrayFromItem(Label.GetLabel("@General_ParentFileStatus"), items)
            End Get
        End Property

#End Region

#Region "Serialization"

        ''' <summary>
        ''' The list element is written only when the field is set. A list never created or read
        ''' leaves no "fileStatusList" element in the XML.
        ''' </summary>
        Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
            Dim filterElement = MyBase.ToXml(parentElement)
            SetAttribute(filterElement, "filterPosition", FilterPosition)
            SetAttribute(filterElement, "removable", Removable)
            If _FileStatusList IsNot Nothing Then _FileStatusList.ToXml(filterElement, "fileStatusList")
            Return filterElement
        End Function

        ''' <summary>
        ''' The position and removable attributes are optional. The status list is always read
        ''' through provider.FileStatus and replaces the field whatever the XML contains.
        ''' currentElement must not be Nothing.
        ''' </summary>
        Public Shared Function FromXml(provider As Provider, currentElement As XmlElement) As SearchFilterParentFileStatus
            If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))
            Dim filter As New SearchFilterParentFileStatus(provider)

            If currentElement.Attributes("filterPosition") IsNot Nothing Then
                filter.FilterPosition = GetInteger(currentElement, "filterPosition")

            End If
            If currentElement.Attributes("removable") IsNot Nothing Then
                filter.Removable = GetBoolean(currentElement, "removable")

            End If
            filter._FileStatusList = GartaNiaObjectList(Of FileStatus).FromXml(provider.FileStatus, currentElement, "fileStatusList")
            Return filter

        End Function

#End Region

        ''' <summary>Resets all internal variables to their default value.</summary>
        Public Overrides Sub Clear()

            ' Empties the existing list rather than replacing it, so callers holding the list from
            ' FileStatusList see it emptied too.
            If _FileStatusList IsNot Nothing Then
                _FileStatusList.Clear()

            End If

        End Sub

    End Class

End Namespace
