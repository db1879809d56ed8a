Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Part

Namespace Model.Providers

    ''' <summary>
    ''' Contract for parts attached to records: load, save, delete, search, merge, address reset and
    ''' responsible-user replacement.
    ''' </summary>
    Public MustInherit Class Part
        Inherits ProviderBase(Of Fundamentals.Model.Part.Part)

#Region " Constructors "

        Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

#End Region

#Region " Public "

        ''' <summary>
        ''' Both extra loads are off by default, so heavier data must be requested explicitly.
        ''' </summary>
        Public MustOverride Function LoadByParent(ByVal recordId As Integer, ByVal tableId As TableId, Optional ByVal loadAllData As Boolean = False, Optional ByVal loadContactData As Boolean = False) As GartaNiaObjectList(Of Fundamentals.Model.Part.Part)
        Public MustOverride Function Save(ByVal Part As GartaNia.Fundamentals.Model.Part.Part) As Integer
        Public MustOverride Sub Delete(ByVal partId As Integer)
        Public MustOverride Function SearchAll(ByVal searchString As String, ByVal searchUsingCPRService As Boolean) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Part.Part)
        ''' <summary>
        ''' Source and destination are each given as a record id plus table id, so the two may
        ''' belong to different tables.
        ''' </summary>
        Public MustOverride Sub Merge(ByVal sourceRecordId As Integer, ByVal sourceTableId As TableId, ByVal destinationRecordId As Integer, ByVal destinationTableId As TableId)
        Public MustOverride Sub ResetAddressMergeProperties(ByVal partId As Integer)
        ''' <summary>
        ''' Ids and field names each arrive as one string. Their format is set by the
        ''' implementation.
        ''' </summary>
        Public MustOverride Function LoadByIdListFieldNameList(ByVal tableId As TableId, ByVal idList As String, ByVal fieldList As String) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Part.Part)
        Public MustOverride Function LoadByEmailList(ByVal emailList As String) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Part.Part)
        ''' <summary>
        ''' Returns a String rather than a count or a Boolean.
        ''' </summary>
        Public MustOverride Function ReplaceResponsible(ByVal CasePickerId As Integer, ByVal DocumentPickerId As Integer, ByVal FoldersUpdate As Boolean, ByVal UserIdToChange As Integer, ByVal UserIdToChangeWith As Integer) As String
        ''' <summary>
        ''' Passes an empty name. The overload below passes the caller's name through unchanged.
        ''' </summary>
        Public Overrides Function FromXml(ByVal currentElement As System.Xml.XmlElement) As GartaNia.Fundamentals.Model.Part.Part
            Return GartaNia.Fundamentals.Model.Part.Part.FromXml(Me.Provider, currentElement, "")
        End Function

        Public Overloads Function FromXml(ByVal currentElement As System.Xml.XmlElement, ByVal name As String) As GartaNia.Fundamentals.Model.Part.Part
            Return GartaNia.Fundamentals.Model.Part.Part.FromXml(Me.Provider, currentElement, name)
        End Function

        ''' <summary>
        ''' The basic variant follows the same rule, with an empty name here and the caller's name
        ''' in the overload.
        ''' </summary>
        Public Overrides Function FromXml_Basic(currentElement As System.Xml.XmlElement) As GartaNia.Fundamentals.Model.Part.Part
            Return GartaNia.Fundamentals.Model.Part.Part.FromXml_Basic(Me.Provider, currentElement, "")
        End Function

        Public Overloads Function FromXml_Basic(ByVal currentElement As System.Xml.XmlElement, ByVal name As String) As GartaNia.Fundamentals.Model.Part.Part
            Return Fundamentals.Model.Part.Part.FromXml_Basic(Me.Provider, currentElement, name)
        End Function
#End Region

    End Class

End Namespace
