' Restricts a search to items tagged with any of a chosen set of subjects. ToFilter ORs one
' "fielddata_subjectid contains (id~~id)" clause per subject. ToUserFriendlyFilter joins each
' subject's cpj value under a subject label. ToXml and FromXml round-trip the position, the
' removable flag and the list under "subjectList". Clear empties that list in place.
Imports System.Xml
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.SearchFilter

    Public Class SearchFilterSubject
        Inherits SearchFilterItem

#Region "Constructors"

        Friend Sub New(provider As Provider)
            MyBase.New(provider)
            ' Creates the list up front, so a new filter serializes an empty "subjectList" rather
            ' than omitting it.
            _SubjectList = New GartaNiaObjectList(Of Subject)
        End Sub

        ''' <summary>
        ''' Public factory behind the Friend constructor. Throws ArgumentNullException when provider
        ''' is Nothing.
        ''' </summary>
        Public Shared Function Create(provider As Provider) As SearchFilterSubject
            If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))
            Return New SearchFilterSubject(provider)

        End Function

#End Region

        Private _SubjectList As GartaNiaObjectList(Of Subject)
        Public Property SubjectList As GartaNiaObjectList(Of Subject)
            Get
                ' Re-creates the list if the setter stored Nothing, so the property never returns
                ' Nothing.
                If _SubjectList Is Nothing Then _SubjectList = New GartaNiaObjectList(Of Subject)
                Return _SubjectList
            End Get
            Set(ByVal value As GartaNiaObjectList(Of Subject))
                _SubjectList = value
            End Set
        End Property

#Region "SearchFilterItem Members"

        ''' <summary>
        ''' A list that is Nothing or empty yields an empty string. Example: subjects 8 and 15 give
        ''' "((fielddata_subjectid contains (8~~8)) or (fielddata_subjectid contains (15~~15)))".
        ''' </summary>
        Default Public Overrides ReadOnly Property ToFilter(ByVal skipXFilter As Boolean, ByVal noiseWords As List(Of String)) As String
            Get
                Dim str As String = String.Empty
                Dim strFilter As String = String.Empty

                If _SubjectList IsNot Nothing Then

                    If _SubjectList.Count = 0 Then
                        Return String.Empty
                    Else

                        For Each item In _SubjectList
                            strFilter = "(fielddata_subjectid contains (" & item.SubjectId & "~~" & item.SubjectId & "))"
                            str = str & strFilter & " or "
                        Next

                        ' Trim removes the characters space, 'o' and 'r', not the word " or ".
                        ' Only the trailing separator goes, because each clause begins with "("
                        ' and ends with ")".
                        str = str.Trim(" or ".ToCharArray())
                        str = "(" & str & ")"

                    End If
                End If

                Return str
            End Get
        End Property

        ''' <summary>
        ''' An empty list returns Nothing, while a list that is Nothing produces an entry with an
        ''' empty item string. Values are joined with "; ", and the last one keeps its separator.
        ''' </summary>
        Public Overrides ReadOnly Property ToUserFriendlyFilter As List(Of FilterItem)
            Get
                Dim items As String = String.Empty

                If _SubjectList IsNot Nothing Then

                    If _SubjectList.Count = 0 Then
                        Return Nothing
                    Else

                        For Each item In _SubjectList
                            items = items & item.cpj & "; "
                        Next

                    End If
                End If
                ToUserFriendlyFilter = FilterItem.CreateArrayFromItem(Label.GetLabel("@General_Subject"), items)
            End Get
        End Property

#End Region

#Region "Serialization"

        Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
            Dim filterElement = MyBase.ToXml(parentElement)
            SetAttribute(filterElement, "filterPosition", FilterPosition)
            SetAttribute(filterElement, "removable", Removable)
            If _SubjectList IsNot Nothing Then _SubjectList.ToXml(filterElement, "subjectList")
            Return filterElement
        End Function

        ''' <summary>
        ''' The flag attributes are optional. The list is always read through provider.Subject and
        ''' replaces the constructor's list. currentElement must not be Nothing.
        ''' </summary>
        Public Shared Function FromXml(provider As Provider, currentElement As XmlElement) As SearchFilterSubject
            If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))
            Dim filter As New SearchFilterSubject(provider)

            If currentElement.Attributes("filterPosition") IsNot Nothing Then
                filter.FilterPosition = GetInteger(currentElement, "filterPosition")

            End If
            If currentElement.Attributes("removable") IsNot Nothing Then
                filter.Removable = GetBoolean(currentElement, "removable")

            End If
            filter._SubjectList = GartaNiaObjectList(Of Subject).FromXml(provider.Subject, currentElement, "subjectList")
            Return filter

        End Function

#End Region

        ''' <summary>Resets all internal variables to their default value.</summary>
        Public Overrides Sub Clear()

            ' Clears in place, so a list held through SubjectList is emptied too.
            If _SubjectList IsNot Nothing Then
                _SubjectList.Clear()

            End If

        End Sub

    End Class

End Namespace
