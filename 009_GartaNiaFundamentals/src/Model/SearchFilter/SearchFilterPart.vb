' Restricts a search to records linked to chosen parts, where each part is a company, person, user
' or group. ToFilter maps each part's runtime type to its own index field name and ORs one
' "contains (id~~id)" clause per part. A user part with record id -3 is resolved to the current
' user's id when the filter is built. ToUserFriendlyFilter lists display names, and ToXml and
' FromXml use the _Basic list serialization under "partList".
Imports System.Xml
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.SearchFilter

    Public Class SearchFilterPart
        Inherits SearchFilterItem

#Region "Constructors"

        Friend Sub New(provider As Provider)
            MyBase.New(provider)
            ' Creates the list up front, so a fresh filter is never Nothing internally.
            _PartList = New GartaNiaObjectList(Of Part.Part)
        End Sub

        ''' <summary>
        ''' Public factory behind the Friend constructor. Throws ArgumentNullException for a Nothing
        ''' provider.
        ''' </summary>
        Public Shared Function Create(provider As Provider) As SearchFilterPart
            If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))
            Return New SearchFilterPart(provider)

        End Function

#End Region

        Private _PartList As GartaNiaObjectList(Of Part.Part)
        ''' <summary>Gets or sets the List of Part Objects the Search-Filter will filter according to.</summary>
        Public Property PartList As GartaNiaObjectList(Of Part.Part)
            Get
                ' Re-creates the list if the setter stored Nothing, so this property never returns
                ' Nothing.
                If _PartList Is Nothing Then _PartList = New GartaNiaObjectList(Of Part.Part)
                Return _PartList
            End Get
            Set(ByVal value As GartaNiaObjectList(Of Part.Part))
                _PartList = value
            End Set
        End Property

#Region "SearchFilterItem Members"


        ''' <summary>
        ''' A list that is Nothing or empty gives an empty string. Example: a company part with id
        ''' 12 and a group part with id 4 give "((partdatacompany contains (12~~12)) or
        ''' (partdatagroup contains (4~~4)))".
        ''' </summary>
        Default Public Overrides ReadOnly Property ToFilter(ByVal skipXFilter As Boolean, ByVal noiseWords As List(Of String)) As String
            Get
                Dim str As String = String.Empty
                Dim strXFilterPrefix As String = String.Empty
                Dim strFilter As String = String.Empty
                Dim strXFilter As String = String.Empty

                If _PartList IsNot Nothing Then
                    If _PartList.Count = 0 Then
                        Return String.Empty
                    Else
                        For i As Integer = 0 To _PartList.Count - 1
                            ' Kept in a local so the -3 substitution below changes only the filter
                            ' text and not the stored part.
                            Dim partRecordId As Integer
                            partRecordId = _PartList(i).PartRecordId
                            'XFilter
                            If TypeOf _PartList(i) Is Part.CompanyPart Then
                                strXFilterPrefix = "partdatacompany"

                            ElseIf TypeOf _PartList(i) Is Part.PersonPart Then
                                strXFilterPrefix = "partdataperson"

                            ElseIf TypeOf _PartList(i) Is Part.UserPart Then
                                strXFilterPrefix = "partdatauser"
                                ' The substitution happens each time ToFilter is read, so the same
                                ' saved filter resolves to whichever user is current on the
                                ' provider.
                                If partRecordId = -3 Then
                                    partRecordId = Provider.CurrentUser.UserId
                                End If

                            ElseIf TypeOf _PartList(i) Is Part.GroupPart Then
                                strXFilterPrefix = "partdatagroup"

                            End If
                            ' A part of none of the four types keeps the prefix chosen for the
                            ' previous item, or an empty prefix if it comes first.
                            strXFilter = "(" & strXFilterPrefix & " contains (" & partRecordId & "~~" & partRecordId & "))"
                            str = str & strXFilter & " or "
                        Next
                        ' Trim removes the characters space, 'o' and 'r', not the word " or ". It
                        ' drops only the trailing separator because each clause starts with "("
                        ' and ends with ")".
                        str = str.Trim(" or ".ToCharArray())
                        str = "(" & str & ")"
                    End If
                End If

                Return str
            End Get
        End Property

        ''' <summary>
        ''' An empty list returns Nothing, while a list that is Nothing gives an entry with an empty
        ''' item string. Display names are joined with "; ", and the last one keeps its separator.
        ''' </summary>
        Public Overrides ReadOnly Property ToUserFriendlyFilter As List(Of FilterItem)
            Get
                Dim items As String = String.Empty

                If _PartList IsNot Nothing Then
                    If _PartList.Count = 0 Then
                        Return Nothing
                    Else
                        For i As Integer = 0 To _PartList.Count - 1
                            items = items & _PartList(i).DisplayName & "; "
                        Next
                    End If
                End If

                ToUserFriendlyFilter = FilterItem.CreateArrayFromItem(Label.GetLabel("@Parts_Parts"), items)
            End Get
        End Property

#End Region

#Region "Serialization"

        ''' <summary>
        ''' Uses ToXml_Basic, which must stay paired with FromXml_Basic in FromXml under the same
        ''' "partList" name.
        ''' </summary>
        Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
            Dim filterElement = MyBase.ToXml(parentElement)
            SetAttribute(filterElement, "filterPosition", FilterPosition)
            SetAttribute(filterElement, "removable", Removable)
            If _PartList IsNot Nothing Then _PartList.ToXml_Basic(filterElement, "partList")
            Return filterElement
        End Function

        ''' <summary>
        ''' The position and removable attributes are optional. The part list is always read through
        ''' provider.Part and replaces the constructor's list. currentElement must not be Nothing.
        ''' </summary>
        Public Shared Function FromXml(provider As Provider, currentElement As XmlElement) As SearchFilterPart
            If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))

            Dim filter As New SearchFilterPart(provider)

            If currentElement.Attributes("filterPosition") IsNot Nothing Then
                filter.FilterPosition = GetInteger(currentElement, "filterPosition")

            End If
            If currentElement.Attributes("removable") IsNot Nothing Then
                filter.Removable = GetBoolean(currentElement, "removable")

            End If

            filter._PartList = GartaNiaObjectList(Of Part.Part).FromXml_Basic(provider.Part, currentElement, "partList")
            Return filter

        End Function

#End Region

        ''' <summary>Resets all internal variables to their default value.</summary>
        Public Overrides Sub Clear()

            ' Clears in place, so references obtained through PartList see the emptied list.
            If _PartList IsNot Nothing Then
                _PartList.Clear()

            End If

        End Sub

    End Class

End Namespace
