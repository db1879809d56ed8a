' Declares an abstract provider whose only operation is a Save for an address book object that
' also takes several type names and range settings. It has no XML parsing override.
Namespace Model.Providers.AddressBook
Public MustInherit Class TelleRaAddressBook
    Inherits ProviderBase(Of Model.AddressBook.TelleRaAddressBook)

    ''' <summary>
    ''' Every argument is required. Beside the type and number-series names, six folder ranges and
    ''' six list ranges are passed as parallel pairs, followed by one Boolean flag.
    ''' </summary>
    Public MustOverride Function Save(telleRaAddressBook As GartaNia.Fundamentals.Model.AddressBook.TelleRaAddressBook, addressTypeName As String, phoneTypeName As String, faxTypeName As String, fileTypeName As String, emailTypeName As String, numberSeriesName As String, Range1OUFolder As Integer, Range2OUFolder As Integer, Range3OUFolder As Integer, Range4OUFolder As Integer, Range5OUFolder As Integer, Range6OUFolder As Integer, Range1ABList As Integer, Range2ABList As Integer, Range3ABList As Integer, Range4ABList As Integer, Range5ABList As Integer, Range6ABList As Integer, telleRa92Earlier As Boolean) As Integer

    Public Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

End Class

End Namespace
