' Holds the process-wide clipboard for copy, cut and paste in shared fields: the list of
' identified objects, a separate featured list and the pending command type. Items are added one
' by one, and featured items can be taken back out of the clipboard list. Readers get the list
' directly, projected to nodes, or as the first item of a node type.
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.CopyCutPaste
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Nodes

Namespace CopyCutPasteMoveOperations
Public Class CopyCutPasteCache
    Private Shared _CopyCutPasteList As GartaNiaObjectList(Of ObjectIdent)
    Private Shared _FeaturedList As GartaNiaObjectList(Of ObjectIdent)
    ''' <summary>
    ''' Not reset by Clear, so the last command type survives until it is set again.
    ''' </summary>
    Private Shared _CommandType As CopyCutPasteCommandType

    Public Shared Property CopyCutPasteList() As GartaNiaObjectList(Of ObjectIdent)
        Get
            If _CopyCutPasteList Is Nothing Then
                _CopyCutPasteList = New GartaNiaObjectList(Of ObjectIdent)
            End If

            Return _CopyCutPasteList
        End Get
        Set(value As GartaNiaObjectList(Of ObjectIdent))
            _CopyCutPasteList = value
        End Set
    End Property

    ''' <summary>
    ''' Built afresh on each read, so adding to or removing from it does not change the clipboard
    ''' list.
    ''' </summary>
    Public Shared ReadOnly Property CopyCutPasteListNodeBase() As GartaNiaObjectList(Of NodeBase)
        Get
            Dim returnValue As New GartaNiaObjectList(Of NodeBase)

            returnValue.AddRange((From identItem As ObjectIdent In CopyCutPasteList
                                Select identItem.NodeBase))
            Return returnValue
        End Get
    End Property


    Public Shared Property FeaturedList() As GartaNiaObjectList(Of ObjectIdent)
        Get
            If _FeaturedList Is Nothing Then
                _FeaturedList = New GartaNiaObjectList(Of ObjectIdent)
            End If

            Return _FeaturedList
        End Get
        Set(value As GartaNiaObjectList(Of ObjectIdent))
            _FeaturedList = value
        End Set
    End Property


    Public Shared Property CommandType() As CopyCutPasteCommandType
        Get
            Return _CommandType
        End Get
        Set(value As CopyCutPasteCommandType)
            _CommandType = value
        End Set
    End Property

    Public Shared Sub AddItem([object] As ObjectIdent)
        If CopyCutPasteList Is Nothing Then
            CopyCutPasteList = New GartaNiaObjectList(Of ObjectIdent)
        End If

        ' Objects whose document has a PACReferenceId above zero are ignored; objects without a
        ' document are always added.
        If [object].Document Is Nothing OrElse [object].Document.PACReferenceId <= 0 Then
            CopyCutPasteList.Add([object])
        End If
    End Sub

    Public Shared Sub AddFeaturedItem([object] As ObjectIdent)
        If FeaturedList Is Nothing Then
            FeaturedList = New GartaNiaObjectList(Of ObjectIdent)
        End If

        FeaturedList.Add([object])
    End Sub

    ''' <summary>
    ''' Removes each featured item from the clipboard list but leaves the featured list itself
    ''' filled.
    ''' </summary>
    Public Shared Sub RemoveFeatured()
        If CopyCutPasteList IsNot Nothing AndAlso FeaturedList IsNot Nothing AndAlso FeaturedList.Count > 0 Then
            For Each item In FeaturedList
                CopyCutPasteList.Remove(item)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Empties both lists in place, so references obtained earlier also see them emptied.
    ''' </summary>
    Public Shared Sub Clear()
        If CopyCutPasteList IsNot Nothing Then
            CopyCutPasteList.Clear()
        End If

        If FeaturedList IsNot Nothing Then
            FeaturedList.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Scans in insertion order and returns the first match, or Nothing when no item has that type.
    ''' </summary>
    Public Shared Function GetFirstItemByType(type As NodeType) As ObjectIdent
        For Each item In CopyCutPasteList
            If item.Type = type Then
                Return item
            End If
        Next

        Return Nothing
    End Function
End Class
End Namespace
