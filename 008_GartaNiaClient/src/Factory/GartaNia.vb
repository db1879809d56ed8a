' Exposes two shared, parameterless procedures under the Factory namespace that can be called
' without creating an instance of the class.
Imports GartaNia.Client.UserInterface.Forms
Imports GartaNia.Client.UserInterface.Factory.BasicClasses

Namespace Factory
    Public Class GartaNia

        Public Shared Sub OpenDocument()
        End Sub


        Public Shared Sub OpenDockableWindow()
        End Sub


    End Class
End Namespace
