' Declares the abstract provider that saves login info, loads the last used entry, and parses
' login info from XML.
Namespace Model.Providers
Public MustInherit Class LoginInfo
    Inherits ProviderBase(Of Model.LoginInfo)

    Public MustOverride Sub Save(ByVal loginInfo As Model.LoginInfo)
    ''' <summary>
    ''' Returns a single object rather than a list.
    ''' </summary>
    Public MustOverride Function LoadLastUsed() As GartaNia.Fundamentals.Model.LoginInfo

    Public Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Parsing is delegated to the model's shared FromXml.
    ''' </summary>
    Public Overrides Function FromXml(ByVal currentElement As System.Xml.XmlElement) As Model.LoginInfo
        Return Model.LoginInfo.FromXml(Provider, currentElement)
    End Function
End Class
End Namespace
