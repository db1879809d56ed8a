' Abstract base for every node of the settings tree. It adds a label, fixed at construction, to
' the provider-bound base object, and its Reload override has an empty body.
Namespace Model.Setting
  Public MustInherit Class Item : Inherits GartaNia.Fundamentals.Model.GartaNiaObject

    Private _Label As String

#Region "Constructors"

    Friend Sub New(ByVal provider As Model.Provider, ByVal label As String)
      MyBase.New(provider)

      _Label = label
    End Sub

#End Region '  Constructors

#Region "Properties"

    Public ReadOnly Property Label As String
      Get
        Return _Label
      End Get
    End Property

#End Region '  Properties

#Region "Methods"

    Public Overrides Sub Reload()

    End Sub

#End Region '  Methods

  End Class

End Namespace
