' Represents one entry of an enumerated field as an integer Value paired with a text Label, built
' on GartaNiaObject, which receives the provider given at construction.
Namespace Model.MetaForms
  Public Class FieldEnumValue
    Inherits GartaNiaObject

#Region "Constructors"

    ''' <summary>
    ''' Friend, so entries can only be created inside this assembly, each tied to the provider
    ''' handed to the base class.
    ''' </summary>
    Friend Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub


#End Region 'Constructors

#Region "Methods"

    Friend Shared Function DecodeValuesString(ByVal provider As Provider, ByVal xml As String) As GartaNiaObjectList(Of FieldEnumValue)

      Dim elements As GartaNiaObjectList(Of FieldEnumValue) = Nothing

      Return elements

    End Function

    Friend Shared Function EncodeValuesString(ByVal values As GartaNiaObjectList(Of FieldEnumValue)) As String

    End Function


    Public Overrides Sub Reload()
    End Sub

#End Region 'Methods

#Region "Properties"

    Public Property Value As Integer
    Public Property Label As String

#End Region 'Properties
  End Class
End Namespace
