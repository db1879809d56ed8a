' Stand-in for SecurityManager of AddinExpress.Outlook (the Office add-in framework's Outlook
' security component): holds whether the Outlook object model's security warnings are switched off.
' There is no Outlook object model guard here, so the setting only stays with the component.
Namespace AddinExpress.Outlook

    Public Class SecurityManager

        Public Sub New()
        End Sub

        ''' <summary>True while the add-in has the object model security warnings switched off.</summary>
        Public Property DisableOOMWarnings As Boolean

    End Class

End Namespace
