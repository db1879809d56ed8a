Namespace Model.HierachyItems.Organization

  ''' <summary>
  ''' Represents a shortcut to a document stored in persistant memory.
  ''' </summary>
  Public Class DocumentShortCut
    Inherits Document


#Region "Constructors"

    ''' <summary>
    ''' Constructor for the DocumentShortCut object
    ''' </summary>
    Friend Sub New(provider As Provider)
      ' Friend constructor, so only code in this assembly can create shortcuts; it adds nothing to
      ' Document.
      MyBase.New(provider)

    End Sub

#End Region

  End Class

End Namespace
