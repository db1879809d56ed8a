Namespace Fundamentals.Model.License
    ''' <summary>
    ''' Hide LicenseType 
    ''' </summary>
    Public Class HideLicenseTypeAttribute
        Inherits Attribute


    End Class
End Namespace
