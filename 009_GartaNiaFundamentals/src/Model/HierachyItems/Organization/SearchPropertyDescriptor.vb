' Plain holder for one search criterion: property name, field type, value and an integer id
' defaulting to zero, plus the IsBestBet property name.
Namespace Model.HierachyItems.Organization

    Public Class SearchPropertyDescriptor
        Public Sub New()
        End Sub
        Public Const IsBestBetPropertyName As String = "IsBestBet"

        Public Property PropertyName As String
        Public Property Type As GartaNia.Fundamentals.Enums.Designer.BaseFieldType
        Public Property Value As Object
        Public Property IdValue As Integer = 0
    End Class

End Namespace
