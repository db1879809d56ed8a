' Declares a public class with no members, so it holds no state or behavior.
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Functions
Imports GartaNia.CommonClasses.Services.Providers
Imports GartaNia.StringHelperFunctions
Imports GartaNia.CommonClasses

Public Class Invoice

End Class
