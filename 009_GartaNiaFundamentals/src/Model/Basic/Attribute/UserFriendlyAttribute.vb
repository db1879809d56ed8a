Namespace Model.Basic.Attribute


  ''' <summary>
  ''' Annototes  parameter to be used when analyzing objects ...
  ''' </summary>
  Public Class UserFriendlyAttribute
    Inherits AnalizedAttribute

    ''' <summary>
    ''' Name has a Friend setter, so outside this assembly it can only be set through the derived
    ''' constructors.
    ''' </summary>
    Private _Name As String

    Public Property Name As String
      Get
        Return _Name
      End Get
      Friend Set(value As String)
        _Name = value
      End Set
    End Property

  End Class

  ''' <summary>
  ''' Marks parameter as XmlAttribute
  ''' </summary>
  Public Class UserFriendlyAttributeAttribute
    Inherits UserFriendlyAttribute

    ''' <summary>
    ''' Takes the name as a constructor argument, the usual way attribute usages supply values.
    ''' </summary>
    Public Sub New(name As String)
      MyBase.Name = name
    End Sub
  End Class

  ''' <summary>
  ''' Marks Parameter as XmlElement
  ''' </summary>
  Public Class UserFriendlyElementAttribute
    Inherits UserFriendlyAttribute

    Public Sub New(name As String)
      MyBase.Name = name
    End Sub
  End Class

End Namespace
