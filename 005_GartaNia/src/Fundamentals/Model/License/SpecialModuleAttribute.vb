' Declares a marker attribute with no data in the license namespace.
Imports System

Namespace Fundamentals.Model.License
    Public Class SpecialModuleAttribute
        Inherits Attribute


    End Class
End Namespace
