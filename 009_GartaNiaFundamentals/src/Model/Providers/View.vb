' Defines the abstract contract for views: loading all or by id, Save, Delete, a name check and an
' in-use check, each keyed by viewId where it takes one. The base class fixes NodeType and parses
' XML through the model's shared FromXml, passing this provider's Provider.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model

Namespace Model.Providers


    ''' <summary>
    ''' Contract for views. Every instance reports NodeType.View, and LoadAll takes a
    ''' Model.View.TypeLoadAll selector.
    ''' </summary>
    Public MustInherit Class View
        Inherits ProviderBase(Of Model.View)

        Public MustOverride Function LoadAll(typeLoadAll As Model.View.TypeLoadAll) As GartaNiaObjectList(Of Model.View)
        Public MustOverride Function LoadById(viewId As Integer) As Model.View
        Public MustOverride Function Save(view As Model.View) As Integer
        Public MustOverride Sub Delete(viewId As Integer)
        ''' <summary>
        ''' Implementations must override ChekName under exactly this spelling. It returns a Boolean
        ''' for a name tested against the given viewId.
        ''' </summary>
        Public MustOverride Function ChekName(viewId As Integer, name As String) As Boolean
        Public MustOverride Function InUse(viewId As Integer) As Boolean

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides ReadOnly Property NodeType As NodeType
            Get
                ' A constant independent of instance state, so every View provider reports the
                ' same node type.
                Return NodeType.View
            End Get
        End Property

        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As Model.View
            Return Model.View.FromXml(Provider, currentElement)
        End Function
    End Class

End Namespace
