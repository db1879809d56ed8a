' Carries a role type id and two nullable flags that start as Nothing.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model

Public Class SigningProperties
	Public Property RoletypeId() As Integer
	Public Property SkipForm() As Boolean? = Nothing
	Public Property SkipWSME() As Boolean? = Nothing
End Class
