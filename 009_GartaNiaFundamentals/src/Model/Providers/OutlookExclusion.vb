Imports GartaNia.Fundamentals.Model.Outlook
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Providers

    ''' <summary>
    ''' Contract for Outlook exclusions. The only load is the full list.
    ''' </summary>
    Public MustInherit Class OutlookExclusion
        Inherits ProviderBase(Of Model.Outlook.OutlookExclusion)

        Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

#Region " Public "

        Public MustOverride Function LoadAll() As GartaNiaObjectList(Of Model.Outlook.OutlookExclusion)

        ''' <summary>
        ''' Always returns NodeType.OutlookExclusion.
        ''' </summary>
        Public Overrides ReadOnly Property NodeType As Enums.NodeType
            Get
                Return Enums.NodeType.OutlookExclusion
            End Get
        End Property

        ''' <summary>
        ''' Rebuilds an exclusion from XML through the model's factory, passing this object's
        ''' Provider along.
        ''' </summary>
        Public Overrides Function FromXml(ByVal currentElement As System.Xml.XmlElement) As Model.Outlook.OutlookExclusion
            Return Model.Outlook.OutlookExclusion.FromXml(Me.Provider, currentElement)
        End Function

#End Region

    End Class

End Namespace
