' Attribute carrying a 32x32 mobile icon name for Images members; GetMobileIconName reads it
' through TryGetAttribute and returns Nothing when none is present.
Imports GartaNia.Fundamentals.Enums

Public Class MobileIconAttribute
    Inherits Attribute


    Private _Name As String

    Public Sub New(iconName_32x32 As String)
        _Name = iconName_32x32
    End Sub


    ''' <summary>
    ''' Settable, unlike IconAttribute's name.
    ''' </summary>
    Public Property IconName_32x32 As String
        Get
            Return _Name
        End Get
        Set(value As String)
            _Name = value
        End Set
    End Property

    Public Overloads Shared Function GetMobileIconName(image As Images) As String
        Dim attribute As MobileIconAttribute = Nothing
        If AttributeMethods.TryGetAttribute(attribute, image) Then
            Return attribute.IconName_32x32

        End If
        Return Nothing
    End Function

End Class
