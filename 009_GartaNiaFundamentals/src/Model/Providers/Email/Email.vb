' Abstract provider for Model.Email.Email whose only operation besides XML loading is
' PerformMerge, which takes an e-mail and returns one.
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Email

Namespace Model.Providers.Email
    Public MustInherit Class Email
        Inherits ProviderBase(Of Model.Email.Email)

        Public MustOverride Function PerformMerge(email As Model.Email.Email) As Model.Email.Email


        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' The model type is fully qualified because a bare Email here names this provider class.
        ''' </summary>
        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As Model.Email.Email
            Return Model.Email.Email.FromXml(Me.Provider, currentElement)
        End Function
    End Class
End Namespace
