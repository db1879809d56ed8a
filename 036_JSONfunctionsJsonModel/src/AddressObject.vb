' Holds one address lookup result as a free-text label plus a structured Addresse. FromJson reads
' it from a JSON array and SerializeToJson writes it back, both through Json.NET, with
' WebHookStarterUserId left out of the JSON. Addresse carries the street, unit, postal and
' coordinate fields and joins them into one street line.
Imports Newtonsoft.Json

Public Class AddressObject
    Inherits GartaNiaJsonModelObject

    Public Property tekst As String
    Public Property adresse As Addresse

    <JsonIgnore()>
    Public Overrides Property WebHookStarterUserId As Integer

    Public Overrides Function SerializeToJson() As String
        Return JsonConvert.SerializeObject(Me)
    End Function

    Public Overrides Function Equals(obj As Object) As Boolean
        ' Deep compare not necessary as these objects are few.
        Return False
    End Function

    Public Shared Function FromJson(json As String) As List(Of AddressObject)
        Return JsonConvert.DeserializeObject(Of List(Of AddressObject))(json)
    End Function
End Class

Public Class Addresse
    Public Property id As Guid
    Public Property status As Integer
    Public Property darstatus As Integer
    Public Property vejkode As String
    Public Property vejnavn As String
    Public Property adresseringsvejnavn As String
    Public Property husnr As String
    Public Property etage As String
    Public Property dør As String

    Public Property supplerendebynavn As String
    Public Property postnr As String
    Public Property postnrnavn As String
    Public Property stormodtagerpostnr As String
    Public Property stormodtagerpostnrnavn As String

    Public Property kommunekode As String

    Public Property adgangsadresseid As Guid
    Public Property x As Double?
    Public Property y As Double?
    Public Property href As String

    ''' <summary>
    ''' Starts from vejnavn, then adds the house number with a comma, the floor with a period and
    ''' the door, each only when non-empty. For example, vejnavn Main, husnr 12, etage 2 and dør tv
    ''' give "Main 12, 2. tv".
    ''' </summary>
    Public Function FormStreetString() As String
        Dim value As String = vejnavn

        If Not String.IsNullOrEmpty(husnr) Then
            value = value + " " + husnr + ","
        End If
        If Not String.IsNullOrEmpty(etage) Then
            value = value + " " + etage + "."
        End If
        If Not String.IsNullOrEmpty(dør) Then
            value = value + " " + dør
        End If
        ' A trailing comma is left only when the house number was the last part added, so Main
        ' with 12 alone becomes "Main 12" rather than "Main 12,".
        If value.LastOrDefault = ","c Then
            value = value.Substring(0, value.Length - 1)
        End If

        Return value
    End Function
End Class
