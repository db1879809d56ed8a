' Defines a part subtype that is created only through Create; it throws on a missing provider and
' otherwise returns a new part that holds nothing but that provider.
Namespace Model.Part

  Public Class DigitalPostShipmentPart
    Inherits Part

    Friend Sub New(ByVal provider As GartaNia.Fundamentals.Model.Provider)
      MyBase.New(provider)
    End Sub

#Region "Create methods"

    Public Shared Function Create(ByVal provider As Model.Provider) As DigitalPostShipmentPart
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      Dim item As New DigitalPostShipmentPart(provider)
      Return item
    End Function

#End Region

    Public Overrides Sub Reload()
      Throw New NotImplementedException()
    End Sub

  End Class

End Namespace
