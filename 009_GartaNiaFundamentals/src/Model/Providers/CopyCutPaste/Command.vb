' Declares three copy-cut-paste providers: an abstract Command whose subclasses implement
' Paste_Shortcut, and two concrete providers for ObjectIdent and ObjectsInfo. Paste_Shortcut takes
' a destination id and NodeType with a list of ObjectIdent items and returns another ObjectIdent
' list. ObjectIdent parses XML through the model's shared FromXml.
Imports GartaNia.Fundamentals.Model.CopyCutPaste

Namespace Model.Providers.CopyCutPaste
    Public MustInherit Class Command
        Inherits GartaNia.Fundamentals.Model.Providers.ProviderBase(Of GartaNia.Fundamentals.Model.CopyCutPaste.Command)

        Public Sub New(provider As Model.Provider)
            MyBase.New(provider)
        End Sub

        Public MustOverride Function Paste_Shortcut(ByVal destinationId As Integer, destinationType As Enums.NodeType, objectIdentList As Model.GartaNiaObjectList(Of Model.CopyCutPaste.ObjectIdent)) As Model.GartaNiaObjectList(Of Model.CopyCutPaste.ObjectIdent)
    End Class

    Public Class ObjectIdent

        Inherits Model.Providers.ProviderBase(Of GartaNia.Fundamentals.Model.CopyCutPaste.ObjectIdent)

        Public Sub New(provider As Model.Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As Model.CopyCutPaste.ObjectIdent
            Return Model.CopyCutPaste.ObjectIdent.FromXml(Provider, currentElement)
        End Function
    End Class

    ''' <summary>
    ''' Only forwards its Provider; unlike ObjectIdent it adds no FromXml override.
    ''' </summary>
    Public Class ObjectsInfo

        Inherits Model.Providers.ProviderBase(Of GartaNia.Fundamentals.Model.CopyCutPaste.ObjectsInfo)

        Public Sub New(provider As Model.Provider)
            MyBase.New(provider)
        End Sub

    End Class

End Namespace
