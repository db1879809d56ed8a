' Abstract data-access contract for agenda folders, covering load, save, delete, rename and
' ordering. XML parsing is concrete through the model type's shared FromXml with this provider.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Agenda
Imports System.Xml

Namespace Model.Providers.Agenda

    Public MustInherit Class Folder
        Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Agenda.Folder)

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(ByVal currentElement As XmlElement) As GartaNia.Fundamentals.Model.Agenda.Folder
            Return GartaNia.Fundamentals.Model.Agenda.Folder.FromXml(Me.Provider, currentElement)
        End Function

        Public MustOverride Function LoadById(ByVal id As Integer) As GartaNia.Fundamentals.Model.Agenda.Folder
        Public MustOverride Function Save(ByVal folder As GartaNia.Fundamentals.Model.Agenda.Folder) As Integer
        Public MustOverride Sub Delete(ByVal id As Integer)
        ''' <summary>
        ''' Unlike Committee's CheckName, this check also takes the parent's NodeType and id besides
        ''' the folder's name and id.
        ''' </summary>
        Public MustOverride Function CheckName(ByVal name As String, ByVal id As Integer, ByVal parentType As NodeType, ByVal parentId As Integer) As Boolean
        Public MustOverride Sub UpdateName(ByVal id As Integer, ByVal name As String)
        ''' <summary>
        ''' The three sort methods take a NodeType with an id rather than a Folder object, so each
        ''' call is addressed by node kind and record id.
        ''' </summary>
        Public MustOverride Sub SortAlphabetically(ByVal nodeType As NodeType, ByVal id As Integer)
        Public MustOverride Sub SortMoveUp(ByVal nodeType As NodeType, ByVal id As Integer)
        Public MustOverride Sub SortMoveDown(ByVal nodeType As NodeType, ByVal id As Integer)

    End Class

End Namespace
