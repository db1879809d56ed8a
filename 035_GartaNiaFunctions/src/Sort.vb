' Orders a list of hierarchy items for display. The sort key comes from the organization sort
' setting, and a reflection-based comparer is handed to the list's Sort. The comparer first groups
' items by a type rank from OuSortOrder. Within a rank it breaks ties by the chosen property, by
' an OU's Sorting number, or by display name. When documents are present and a
' StringPropertyDescriptor is used, only pairs of two documents follow that property and
' direction; every other pair keeps ascending type and display-name order.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.HierachyItems
Imports GartaNia.Fundamentals.Model.Setting

Public Class Sort

    ''' <summary>
    ''' The order comes only from the first value of the OrganizationSort setting, and a value
    ''' matching none of the cases leaves the list as it is. Alphabetical sorts by DisplayName
    ''' ascending; LastEdited and Created sort descending by those properties.
    ''' </summary>
    Public Shared Sub SortItemsByDisplayName(ByRef OUItemList As GartaNiaObjectList(Of HierarchyItem), direction As ComponentModel.ListSortDirection)

        ' An empty or missing list returns before the setting is read.
        If OUItemList Is Nothing OrElse OUItemList.Count = 0 Then
            Exit Sub
        End If

        Select Case (Settings.AllSettings(SettingEnum.OrganizationSort).Value).Value(0)

            Case SettingDropDownItemNew.OrganizationSort_alphabetical

                ApplySortCore(OUItemList, New StringPropertyDescriptor("DisplayName", Nothing), ComponentModel.ListSortDirection.Ascending, False)

            Case SettingDropDownItemNew.OrganizationSort_LastEdited

                ' True here turns on document-only ordering even when the list holds no documents,
                ' so non-document pairs still compare by type rank and display name in ascending
                ' order.
                ApplySortCore(OUItemList, New StringPropertyDescriptor("LastEdited", Nothing), ComponentModel.ListSortDirection.Descending, True)

            Case SettingDropDownItemNew.OrganizationSort_Created

                ApplySortCore(OUItemList, New StringPropertyDescriptor("Created", Nothing), ComponentModel.ListSortDirection.Descending, True)

        End Select

    End Sub

    ''' <summary>
    ''' Type ranks are compared first in every comparison: lower values come earlier in ascending
    ''' order, and Unknown (-1) precedes all known types. File and FileShortCut share 8, and
    ''' Document and DocumentShortCut share 10, so a shortcut ties with its kind and is then ordered
    ''' by the property.
    ''' </summary>
    Protected Enum OuSortOrder As Integer
        Unknown = -1

        Company = 0
        Person = 1
        Favourite = 2
        SavedSearch = 3
        JournalItem = 4
        OU = 5
        OUFolder = 6
        FileFolder = 7
        File = 8
        FileShortCut = 8
        FormFolder = 9
        Document = 10
        DocumentShortCut = 10
        FormData = 11

    End Enum

    ''' <summary>
    ''' Nothing, and anything that is not a HierarchyItem, ranks as Unknown; a HierarchyItem is
    ''' passed on to the typed overload.
    ''' </summary>
    Private Shared Function GetSortOrder(value As Object) As OuSortOrder

        If value Is Nothing Then
            Return OuSortOrder.Unknown
        ElseIf TypeOf value Is HierarchyItem Then
            Return GetSortOrder(DirectCast(value, HierarchyItem))
        Else
            Return OuSortOrder.Unknown
        End If

    End Function

    ''' <summary>
    ''' Maps the node type to its rank. Shortcuts map onto File and Document, so a Document and a
    ''' DocumentShortcut count as the same kind in the document-only checks. Node types not listed
    ''' here stay Unknown.
    ''' </summary>
    Private Shared Function GetSortOrder(ouItem As HierarchyItem) As OuSortOrder

        Dim SortOrder As OuSortOrder = OuSortOrder.Unknown

        Select Case ouItem.Type
            Case NodeType.OrganizationalUnit
                SortOrder = OuSortOrder.OU
            Case NodeType.OutlookFolder
                SortOrder = OuSortOrder.OUFolder
            Case NodeType.FileFolder
                SortOrder = OuSortOrder.FileFolder
            Case NodeType.File
                SortOrder = OuSortOrder.File
            Case NodeType.Document
                SortOrder = OuSortOrder.Document
            Case NodeType.FileShortcut
                SortOrder = OuSortOrder.File
            Case NodeType.DocumentShortcut
                SortOrder = OuSortOrder.Document
            Case NodeType.FormFolder
                SortOrder = OuSortOrder.FormFolder
            Case NodeType.FormData
                SortOrder = OuSortOrder.FormData
            Case NodeType.JournalItem
                SortOrder = OuSortOrder.JournalItem
            Case NodeType.Company
                SortOrder = OuSortOrder.Company
            Case NodeType.Person
                SortOrder = OuSortOrder.Person
            Case NodeType.Favourite
                SortOrder = OuSortOrder.Favourite
            Case NodeType.SavedSearch
                SortOrder = OuSortOrder.SavedSearch
        End Select

        Return SortOrder

    End Function

    ''' <summary>
    ''' Adjusts the property and the document-only flag before sorting. With any Document or
    ''' DocumentShortcut in the list, a StringPropertyDescriptor switches document-only ordering on,
    ''' even if the caller passed False.
    ''' </summary>
    Private Shared Sub ApplySortCore(ByRef OUItemList As GartaNiaObjectList(Of HierarchyItem), ByVal prop As ComponentModel.PropertyDescriptor, ByVal direction As ComponentModel.ListSortDirection, Optional SortOnlyDocuments As Boolean = False)

        If OUItemList Is Nothing OrElse OUItemList.Count = 0 Then
            Exit Sub
        End If

        Dim cnt As Integer = (From n As HierarchyItem In OUItemList Where n.Type = NodeType.Document OrElse n.Type = NodeType.DocumentShortcut).Count

        If TypeOf prop Is StringPropertyDescriptor Then
            If cnt > 0 Then
                SortOnlyDocuments = True
            End If
        Else
            ' A descriptor of another class named ItemType is swapped for an Extension descriptor,
            ' so item-type ordering becomes extension ordering among documents.
            If prop.Name = "ItemType" Then
                'Sortieren nach Datei, Ordner und Dokument
                prop = New StringPropertyDescriptor("Extension", Nothing)
                If cnt > 0 Then
                    SortOnlyDocuments = True
                End If
            End If
        End If

        Dim comp As PropertyComparerOUItem(Of HierarchyItem) = New PropertyComparerOUItem(Of HierarchyItem)(prop, direction)

        comp.SortOnlyDocuments = SortOnlyDocuments

        OUItemList.Sort(comp)

    End Sub

    ''' <summary>
    ''' Compares items by reading the named property through reflection. The direction is applied by
    ''' negating the ascending result, except for non-document pairs under SortOnlyDocuments, which
    ''' stay ascending.
    ''' </summary>
    Private Class PropertyComparerOUItem(Of T) : Implements IComparer(Of T)

        Private _property As ComponentModel.PropertyDescriptor
        Private _direction As ComponentModel.ListSortDirection
        ''' <summary>
        ''' Set by ApplySortCore after construction; when True, only pairs of two documents are
        ''' compared by the chosen property.
        ''' </summary>
        Public Property SortOnlyDocuments As Boolean = False
        ''' <summary>
        ''' The property name used for non-document pairs and for the last tie-break in extension
        ''' ordering.
        ''' </summary>
        Public Property DefaultProperty As String = "DisplayName"
        Private Property OutlookItemKindProperty As String = "OutlookItemKind"
        Public Sub New(prop As ComponentModel.PropertyDescriptor, direction As ComponentModel.ListSortDirection)
            _property = prop
            _direction = direction
        End Sub

        ''' <summary>
        ''' Returns String.Empty for a Nothing item or an empty name, and Nothing when the item's
        ''' type has no public property of that name; otherwise returns the property value read
        ''' through reflection.
        ''' </summary>
        Private Function GetPropertyValue(value As Object, prop As String) As Object

            If value Is Nothing OrElse String.IsNullOrEmpty(prop) Then
                Return String.Empty
            End If

            Dim propInfo As System.Reflection.PropertyInfo = value.GetType().GetProperty(prop)

            If propInfo Is Nothing Then
                Return Nothing
            Else
                Return propInfo.GetValue(DirectCast(value, HierarchyItem), Nothing)
            End If
        End Function

        Public Function Compare(ByVal xWord As T, ByVal yWord As T) As Integer Implements IComparer(Of T).Compare
            If _direction = ComponentModel.ListSortDirection.Ascending Then
                Return CompareAscending(xWord, yWord)
            Else
                Return CompareDescending(xWord, yWord)
            End If
        End Function

        Public Function GetHashCode(ByVal obj As T) As Integer
            Return obj.GetHashCode()
        End Function

        ''' <summary>
        ''' Chooses which pair of property values decides, then passes them to the five-argument
        ''' overload, which still ranks by type first.
        ''' </summary>
        Private Function CompareAscending(ByVal xValue As Object, ByVal yValue As Object) As Integer

            Dim xValueToCompare As Object
            Dim yValueToCompare As Object

            Dim compareAsExtensions As Boolean = False

            If SortOnlyDocuments Then

                ' Both items must rank as Document, which covers documents and document shortcuts;
                ' any other pair is compared by DisplayName. For example, an OU against a file
                ' folder still differs by rank, 5 against 7, before names matter.
                If Not (GetSortOrder(xValue) = OuSortOrder.Document AndAlso GetSortOrder(yValue) = OuSortOrder.Document) Then

                    xValueToCompare = GetPropertyValue(xValue, DefaultProperty)
                    yValueToCompare = GetPropertyValue(yValue, DefaultProperty)

                Else

                    xValueToCompare = GetPropertyValue(xValue, _property.Name)
                    yValueToCompare = GetPropertyValue(yValue, _property.Name)

                    ' Extension ordering has three levels: extension, then OutlookItemKind on a
                    ' tie, then DisplayName. Whichever level first differs leaves its values in
                    ' place for the final comparison at the end.
                    If _property.Name.ToLower = "extension" Then

                        ' primär nach Item-Typ und sekundär nach Extension sortieren.

                        compareAsExtensions = True

                        Dim compResult As Integer = CompareAscending(xValue, yValue, xValueToCompare, yValueToCompare, compareAsExtensions)
                        If compResult = 0 Then

                            ' Wenn primär gleich, nach Outlook-Type sortieren
                            xValueToCompare = GetPropertyValue(xValue, OutlookItemKindProperty)
                            yValueToCompare = GetPropertyValue(yValue, OutlookItemKindProperty)

                            compResult = CompareAscending(xValue, yValue, xValueToCompare, yValueToCompare, False)

                        End If

                        If compResult = 0 Then
                            ' Wenn primär UND sekundär gleich, nach Anzeigename sortieren
                            compareAsExtensions = False
                            xValueToCompare = GetPropertyValue(xValue, DefaultProperty)
                            yValueToCompare = GetPropertyValue(yValue, DefaultProperty)
                        End If

                    End If

                End If

            Else

                Dim propertyName As String = _property.Name

                ' Extension only decides when at least one side is a document, so two
                ' non-documents fall back to DisplayName.
                If Not (GetSortOrder(xValue) = OuSortOrder.Document OrElse GetSortOrder(yValue) = OuSortOrder.Document) Then
                    If propertyName.ToLower = "extension" Then
                        propertyName = DefaultProperty
                    End If
                End If

                xValueToCompare = GetPropertyValue(xValue, propertyName)
                yValueToCompare = GetPropertyValue(yValue, propertyName)

            End If

            Return CompareAscending(xValue, yValue, xValueToCompare, yValueToCompare, compareAsExtensions)

        End Function

        ''' <summary>
        ''' Ranks by OuSortOrder first and returns that result when the ranks differ. compResult
        ''' starts at 0, so an equal rank with a Nothing value on either side, or any exception
        ''' while comparing values, gives 0.
        ''' </summary>
        Private Function CompareAscending(ByVal xValue As Object, ByVal yValue As Object, ByVal xValueToCompare As Object, ByVal yValueToCompare As Object, ByVal compareAsExtensions As Boolean) As Integer

            Dim compResult As Integer

            If TypeOf xValue IsNot IComparable Then

                Dim xSortOrder As OuSortOrder = GetSortOrder(xValue)
                Dim ySortOrder As OuSortOrder = GetSortOrder(yValue)

                compResult = CType(xSortOrder, IComparable).CompareTo(ySortOrder)

                If compResult = 0 Then
                    If xValueToCompare IsNot Nothing AndAlso yValueToCompare IsNot Nothing Then
                        Try

                            'sort by Sort-Property 
                            If TypeOf xValue Is GartaNia.Fundamentals.Model.HierachyItems.Organization.OrganizationalUnit AndAlso TypeOf yValue Is GartaNia.Fundamentals.Model.HierachyItems.Organization.OrganizationalUnit Then
                                ' When either OU has a positive Sorting, the Sorting numbers alone
                                ' decide; for example, 3 against 0 returns 1, so the OU with 3
                                ' goes after. Names decide only when both are 0 or less.
                                If CType(xValue, GartaNia.Fundamentals.Model.HierachyItems.Organization.OrganizationalUnit).Sorting > 0 Or CType(yValue, GartaNia.Fundamentals.Model.HierachyItems.Organization.OrganizationalUnit).Sorting > 0 Then
                                    If CType(xValue, GartaNia.Fundamentals.Model.HierachyItems.Organization.OrganizationalUnit).Sorting > CType(yValue, GartaNia.Fundamentals.Model.HierachyItems.Organization.OrganizationalUnit).Sorting Then
                                        Return 1
                                    ElseIf CType(xValue, GartaNia.Fundamentals.Model.HierachyItems.Organization.OrganizationalUnit).Sorting = CType(yValue, GartaNia.Fundamentals.Model.HierachyItems.Organization.OrganizationalUnit).Sorting Then
                                        Return 0
                                    Else
                                        Return -1
                                    End If
                                End If
                            End If


                            ' Two strings use the shared string comparers, CompareExtensions when
                            ' compareAsExtensions is set; other values are compared through
                            ' IComparable, and a failed cast ends in the empty Catch.
                            If TypeOf xValueToCompare Is String AndAlso TypeOf yValueToCompare Is String Then
                                If compareAsExtensions Then
                                    compResult = GartaNia.Fundamentals.Functions.String.CompareExtensions(CStr(xValueToCompare), CStr(yValueToCompare))
                                Else
                                    compResult = GartaNia.Fundamentals.Functions.String.CompareStringsNumeric(CStr(xValueToCompare), CStr(yValueToCompare))
                                End If
                            Else
                                compResult = CType(xValueToCompare, IComparable).CompareTo(yValueToCompare)
                            End If
                        Catch ex As System.Exception
                        End Try
                    End If
                End If
            End If

            Return compResult

        End Function

        ''' <summary>
        ''' Negates the ascending result for the whole list, except that under SortOnlyDocuments a
        ''' pair that is not two documents is compared ascending by DisplayName. For example, with
        ''' LastEdited the non-document items stay in ascending order while pairs of documents are
        ''' reversed.
        ''' </summary>
        Private Function CompareDescending(ByVal xValue As Object, ByVal yValue As Object) As Integer
            If SortOnlyDocuments Then
                If Not (GetSortOrder(xValue) = OuSortOrder.Document AndAlso GetSortOrder(yValue) = OuSortOrder.Document) Then
                    Dim xValueToCompare As Object = GetPropertyValue(xValue, DefaultProperty)
                    Dim yValueToCompare As Object = GetPropertyValue(yValue, DefaultProperty)
                    Return CompareAscending(xValue, yValue, xValueToCompare, yValueToCompare, False)
                Else
                    Return CompareAscending(xValue, yValue) * -1
                End If
            Else
                Return CompareAscending(xValue, yValue) * -1
            End If
        End Function

    End Class

    ''' <summary>
    ''' Carries only a name: GetValue returns Nothing, and SetValue and ResetValue do nothing,
    ''' because the comparer reads values by reflection using Name. ApplySortCore checks for this
    ''' class to decide whether document-only ordering is turned on.
    ''' </summary>
    Private NotInheritable Class StringPropertyDescriptor : Inherits ComponentModel.PropertyDescriptor

        Public Sub New(name As String, attrs As Attribute())
            MyBase.New(name, attrs)
        End Sub

        Public Overrides Function CanResetValue(component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType As Type
            Get
                Return GetType(String)
            End Get
        End Property

        Public Overrides Function GetValue(component As Object) As Object

        End Function

        Public Overrides ReadOnly Property IsReadOnly As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType As Type
            Get
                Return GetType(String)
            End Get
        End Property

        Public Overrides Sub ResetValue(component As Object)

        End Sub

        Public Overrides Sub SetValue(component As Object, value As Object)

        End Sub

        Public Overrides Function ShouldSerializeValue(component As Object) As Boolean
            Return False
        End Function

    End Class

End Class
