Imports System

Namespace Fundamentals.Model.License
    ''' <summary>
    ''' Can be enabled/disabled from license manager only
    ''' </summary>
    Public Class CanBeEnabledFromLMOnlyAttribute
        Inherits Attribute




    End Class
End Namespace
