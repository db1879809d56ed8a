' Part of the stand-in for the Office add-in framework (Add-in Express): makes the add-in's task panes
' and Outlook forms from the class names its collection items give, as the framework does when the
' host shows them.
Namespace AddinExpress.MSO

    Friend Module PaneFactory

        ''' <summary>
        ''' Makes an instance of the named class, looked for in the add-in module's assembly first, then
        ''' in every loaded assembly.
        ''' </summary>
        Friend Function CreateByClassName(ByVal className As String, ByVal owner As ADXAddinModule) As Object
            Dim paneType As Type = Nothing
            If owner IsNot Nothing Then
                paneType = owner.GetType().Assembly.GetType(className)
            End If
            If paneType Is Nothing Then
                For Each loaded As Reflection.Assembly In AppDomain.CurrentDomain.GetAssemblies()
                    paneType = loaded.GetType(className)
                    If paneType IsNot Nothing Then Exit For
                Next
            End If
            If paneType Is Nothing Then
                Throw New TypeLoadException("The class " & className & " was not found.")
            End If
            Return Activator.CreateInstance(paneType)
        End Function

    End Module

End Namespace
