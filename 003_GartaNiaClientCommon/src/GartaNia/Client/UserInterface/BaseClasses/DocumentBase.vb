' The base of the controls the client opens as documents (in a DocumentBaseHost or a tab),
' written from the client's (008) OpenDocument: GartaNiaObjectDocumentBase is one of them.

Namespace Global.GartaNia.Client.UserInterface.BaseClasses
    ''' <summary>A control that the client opens as a document of its own.</summary>
    Public Class DocumentBase
        Inherits System.Windows.Forms.UserControl
    End Class
End Namespace
