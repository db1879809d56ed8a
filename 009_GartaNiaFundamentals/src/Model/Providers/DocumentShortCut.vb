' Abstract provider for document shortcuts. Each placement is given as an id together with a
' NodeType, so both values travel as a pair in Move, Copy and the parent-based loads.
' Implementations load, save, delete, move and copy shortcuts, and list them by parent or by an id
' list.
Option Strict On

Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Nodes

Namespace Model.Providers

    Public MustInherit Class DocumentShortCut
        Inherits ProviderBase(Of Model.DocumentShortCut)

#Region "Constructor"

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As Model.DocumentShortCut
            Return Model.DocumentShortCut.FromXml(Provider, currentElement)
        End Function

#End Region

#Region "Methods"

        Public MustOverride Sub Delete(documentShortCutId As Integer)

        Public MustOverride Function LoadById(id As Integer) As Model.DocumentShortCut

        Public MustOverride Function Save(documentShortCut As Model.DocumentShortCut) As Integer

        Public MustOverride Sub Move(documentShortCutId As Integer, moveToId As Integer, moveToNodeType As NodeType)

        ''' <summary>
        ''' LoadShortCutId returns a plain Integer, so a caller gets an id rather than a
        ''' Model.DocumentShortCut and must call LoadById to get the object.
        ''' </summary>
        Public MustOverride Function LoadShortCutId(nodeId As Integer, nodeType As NodeType, recordId As Integer) As Integer

        ''' <summary>
        ''' The id list is a single String whose format is left to the implementation.
        ''' </summary>
        Public MustOverride Function LoadListFromIdList(parentNodeId As Integer, parentNodeType As NodeType, idList As String) As GartaNiaObjectList(Of Model.DocumentShortCut)

        Public MustOverride Function LoadByParent(parentNodeId As Integer, parentNodeType As NodeType) As GartaNiaObjectList(Of Model.DocumentShortCut)

        Public MustOverride Function Copy(shortCutId As Integer, copyToId As Integer, copyToNodeType As NodeType) As Integer

#End Region

    End Class

End Namespace
