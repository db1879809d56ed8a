Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Providers

    ''' <summary>
    ''' Contract for Outlook licence information.
    ''' </summary>
    Public MustInherit Class OutlookLicenseInfo
        Inherits ProviderBase(Of Model.OutlookLicenseInfo)

        Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

#Region " Public "

        Public MustOverride Sub Save(ByVal outlookLicenseInfo As Model.OutlookLicenseInfo)

        ''' <summary>
        ''' Takes no arguments, so the implementation alone decides which licence record is
        ''' returned.
        ''' </summary>
        Public MustOverride Function Load() As Model.OutlookLicenseInfo

        ''' <summary>
        ''' Rebuilds the licence info from XML through the model's factory, passing this object's
        ''' Provider along.
        ''' </summary>
        Public Overrides Function FromXml(ByVal currentElement As System.Xml.XmlElement) As Model.OutlookLicenseInfo

            Return Model.OutlookLicenseInfo.FromXml(Me.Provider, currentElement)


        End Function


#End Region

    End Class

End Namespace
