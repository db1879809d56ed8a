' Shortcut type for documents; adds only the base class's two constructors.
Namespace Objects
Public Class DocumentShortCut
    Inherits ShortCut

    Public Sub New()

    End Sub
    Public Sub New(ByVal currentElement As System.Xml.XmlElement)
        MyBase.New(currentElement)
    End Sub
End Class
End Namespace
