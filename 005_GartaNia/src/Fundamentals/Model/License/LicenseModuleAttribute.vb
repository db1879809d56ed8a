' Declares attributes allowed once per enum field: three are bare markers whose presence alone
' matters, and SortWeight also holds an Integer ordering key.
Namespace Fundamentals.Model.License

  <AttributeUsage(AttributeTargets.Field, allowmultiple:=False)>
  Public Class IsHiddenInCloudModeAttribute
    Inherits Attribute
  End Class

  <AttributeUsage(AttributeTargets.Field, allowmultiple:=False)>
  Public Class CanBeEnabledFromLMOnly
    Inherits Attribute
  End Class

  <AttributeUsage(AttributeTargets.Field, allowmultiple:=False)>
  Public Class SortWeight
    Inherits Attribute
    Public Property Sort As Integer
    ''' <summary>
    ''' No range check is made, so zero or negative weights are kept as given.
    ''' </summary>
    Public Sub New(sort As Integer)
      Me.Sort = sort
    End Sub
  End Class


  <AttributeUsage(AttributeTargets.Field, allowmultiple:=False)>
  Public Class HideLicenseType
    Inherits Attribute
  End Class

End Namespace
