' Provides a part subtype whose only behavior is creation through Create, which rejects a missing
' provider and returns a part holding just that provider.
Namespace Model.Part

  Public Class ContactPickerPart
    Inherits Part

    Friend Sub New(ByVal provider As GartaNia.Fundamentals.Model.Provider)
      MyBase.New(provider)
    End Sub

#Region "Create methods"

    Public Shared Function Create(ByVal provider As Model.Provider) As ContactPickerPart
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      Dim item As New ContactPickerPart(provider)
      Return item
    End Function

#End Region

    Public Overrides Sub Reload()
      Throw New NotImplementedException()
    End Sub

  End Class

End Namespace
