' Carries a list of hierarchy items together with an optional sort setting and moves them to and
' from XML, leaving loading to the provider. ToXml writes the sorting and the items as child
' sections named "explorerSorting" and "items", but only when each is set. FromXml reads a section
' back only when a child of that name exists, and it builds the items with
' provider.OrganizationHierachy rather than the provider itself. LoadByParent passes its arguments
' to provider.ExplorerItems, and the shorter overload fills in fixed defaults for the flags it
' does not take.
Imports System.Xml
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Enums.Designer
Imports GartaNia.Fundamentals.Exceptions
Imports GartaNia.Fundamentals.Model.Explorers


Namespace Model.Explorers
    Public Class ExplorerItems : Inherits GartaNiaObject

        Private Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' May be Nothing, in which case no explorerSorting section is written and FromXml leaves
        ''' it unset.
        ''' </summary>
        Private _ExplorerSorting As ExplorerSorting
        Public Property ExplorerSorting() As ExplorerSorting
            Get
                Return Me._ExplorerSorting
            End Get
            Set(ByVal value As ExplorerSorting)
                Me._ExplorerSorting = value
            End Set
        End Property

        Private _Items As GartaNiaObjectList(Of HierachyItems.HierarchyItem)
        Public Property Items() As GartaNiaObjectList(Of HierachyItems.HierarchyItem)
            Get
                Return Me._Items
            End Get
            Set(ByVal value As GartaNiaObjectList(Of HierachyItems.HierarchyItem))
                Me._Items = value
            End Set
        End Property

        Public Shared Function Create(ByVal provider As Provider) As ExplorerItems
            If provider Is Nothing Then
                Throw New System.ArgumentNullException("provider")
            End If
            Return New ExplorerItems(provider)
        End Function

        ''' <summary>
        ''' The section names used here are the ones FromXml looks for; a member that is Nothing is
        ''' left out, not written empty.
        ''' </summary>
        Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
            Dim element As XmlElement = MyBase.ToXml(parentElement)

            If Me.ExplorerSorting IsNot Nothing Then
                Me.ExplorerSorting.ToXml(element, "explorerSorting")
            End If

            If Me.Items IsNot Nothing Then
                Me.Items.ToXml(element, "items")
            End If
            Return element
        End Function

        ''' <summary>
        ''' The element passed in must be named "ExplorerItems"; any other tag throws
        ''' ArgumentException.
        ''' </summary>
        Public Overloads Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As XmlElement) As ExplorerItems
            Dim ExplorerItems As ExplorerItems

            If currentElement.Name <> GetType(ExplorerItems).Name Then
                Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", _
                    GetType(ExplorerItems).Name, currentElement.Name))
            End If

            ExplorerItems = New ExplorerItems(provider)
            With ExplorerItems
                ' SelectSingleNode with a bare name matches a direct child element, the same child
                ' that ExplorerSorting.FromXml then searches for by name.
                If currentElement.SelectSingleNode("explorerSorting") IsNot Nothing Then
                    .ExplorerSorting = Explorers.ExplorerSorting.FromXml(provider, currentElement, "explorerSorting")
                End If

                If currentElement.SelectSingleNode("items") IsNot Nothing Then
                    ' The list is built with provider.OrganizationHierachy, not the provider
                    ' passed in, so that member must be available when items are present.
                    .Items = GartaNiaObjectList(Of HierachyItems.HierarchyItem).FromXml(provider.OrganizationHierachy, currentElement, "items")
                End If

            End With

            Return ExplorerItems
        End Function

        ''' <summary>
        ''' Update item in _Items with item
        ''' </summary>
        Public Sub RefreshItem(ByVal item As HierachyItems.HierarchyItem)
            ' Replaces only the first entry whose Id and Type both equal the given item's, then
            ' stops; matching on both keeps an item from overwriting one of another type that
            ' shares its Id. An item with no match is not added, nothing happens when Items is
            ' Nothing, and a Nothing item throws as soon as the loop reads item.Id.
            If Me.Items IsNot Nothing Then
                For y As Integer = 0 To Me.Items.Count - 1
                    If Me.Items(y).Id = item.Id AndAlso Me.Items(y).Type = item.Type Then
                        Me.Items(y) = item
                        Exit For
                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' Overrides the base Reload with no action, so calling it leaves the current sorting and
        ''' items as they are.
        ''' </summary>
        Public Overrides Sub Reload()
        End Sub

        ''' <summary>
        ''' Checks provider, then forwards every other argument unchanged and in the same order to
        ''' provider.ExplorerItems.LoadByParent, returning its result.
        ''' </summary>
        Public Overloads Shared Function LoadByParent(ByVal provider As Provider, ByVal parentId As Integer, _
                                                      ByVal parentType As NodeType, ByVal documentViewId As Integer, _
                                                      ByVal fileViewId As Integer, ByVal nextNodeId As Integer, _
                                                      ByVal nextNodeType As NodeType, ByVal isOffline As Boolean, _
                                                      ByVal logAction As Boolean, ByVal loadOnlyPublishedTemplates As Boolean, _
                                                      ByVal isOpenedFromFavouriteTab As Boolean, _
                                                      ByVal isRootForOfflineFolder As Boolean, _
                                                      ByVal shortCutId As Integer, ByVal explorerViewId As Integer,
                                                      ByVal dateFormat As String, ByVal timeFormat As String,
                                                      ByVal localOffsetHoursSummer As Integer, ByVal localOffsetHoursWinter As Integer) As ExplorerItems
            If provider Is Nothing Then
                Throw New System.ArgumentNullException("provider")
            End If
            Return provider.ExplorerItems.LoadByParent(parentId, parentType, documentViewId, fileViewId, _
                                                       nextNodeId, nextNodeType, isOffline, logAction, _
                                                       loadOnlyPublishedTemplates, _
                                                       isOpenedFromFavouriteTab, _
                                                       isRootForOfflineFolder, _
                                                       shortCutId, explorerViewId, dateFormat, timeFormat, localOffsetHoursSummer, localOffsetHoursWinter)
        End Function

        Public Overloads Shared Function LoadByParent(ByVal provider As Provider, ByVal parentId As Integer, _
                                                      ByVal parentType As NodeType, ByVal documentViewId As Integer, _
                                                      ByVal fileViewId As Integer, ByVal nextNodeId As Integer, _
                                                      ByVal nextNodeType As NodeType, ByVal explorerViewId As Integer,
                                                      ByVal dateFormat As String, ByVal timeFormat As String,
                                                      ByVal localOffsetHoursSummer As Integer, ByVal localOffsetHoursWinter As Integer) As ExplorerItems
            ' Uses fixed defaults: isOffline False, logAction True, loadOnlyPublishedTemplates
            ' False, isOpenedFromFavouriteTab False, isRootForOfflineFolder False and shortCutId
            ' 0. The null check on provider happens in the overload it calls.
            Return LoadByParent(provider, parentId, parentType, documentViewId, _
                              fileViewId, nextNodeId, nextNodeType, False, True, False, False, False, 0, explorerViewId, dateFormat, timeFormat, localOffsetHoursSummer, localOffsetHoursWinter)
        End Function
    End Class
End Namespace
