' Declares the abstract provider for logged exceptions: saving them, loading those still unsent,
' and marking them as sent. XML parsing goes to the model.
Namespace Model.Providers.Log
Public MustInherit Class LogException
    Inherits ProviderBase(Of Model.Log.LogException)

    Public MustOverride Function Save(ByVal logException As Model.Log.LogException) As Integer
    Public MustOverride Function GetUnsended() As GartaNiaObjectList(Of Model.Log.LogException)
    ''' <summary>
    ''' Marking is keyed by the exception text rather than by an id, so every record sharing that
    ''' text may be affected.
    ''' </summary>
    Public MustOverride Sub MarkAsSended(ByVal exceptionString As String)

    Public Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Delegates parsing to the model's shared FromXml.
    ''' </summary>
    Public Overrides Function FromXml(ByVal currentElement As System.Xml.XmlElement) As Model.Log.LogException
        Return Model.Log.LogException.FromXml(Provider, currentElement)
    End Function

End Class
End Namespace
