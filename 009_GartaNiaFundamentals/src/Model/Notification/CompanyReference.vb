' A notification reference fixed to the Companies table, whose company is loaded lazily by
' RecordId.
Namespace Model.Notification
  Public Class CompanyReference
    Inherits NotificationReference

#Region "Constructor"

    Friend Sub New(ByVal provider As Provider)
      MyBase.New(provider)

      Me.TableId = Enums.TableId.Companies

    End Sub

#End Region

#Region "Properties"

    Private _Company As GartaNia.Fundamentals.Model.Part.CompanyPart
    Public Property Company() As Part.CompanyPart
      Get
        ' Loads once from provider.Company and caches the result. Assigning the property directly
        ' bypasses the load.
        If _Company Is Nothing Then
          _Company = Me.Provider.Company.LoadById(Me.RecordId)
        End If

        Return _Company
      End Get
      Set(ByVal value As Part.CompanyPart)
        _Company = value
      End Set
    End Property

#End Region

  End Class
End Namespace
