' Add-in Express Word task pane whose constructor only builds its components through
' InitializeComponent.
Imports System.Windows.Forms
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.Word
Imports AddinExpress.WD

Partial Public Class NotesADXWordTaskPane
  Inherits AddinExpress.WD.ADXWordTaskPane
    Public Sub New()
        Me.InitializeComponent()

    End Sub

End Class
