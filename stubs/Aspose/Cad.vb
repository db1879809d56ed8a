' Stand-in for Aspose.CAD (the DWG/DXF drawing library): Image.Load/Save and the PDF options as the
' GartaNia parts call them. No served package reads AutoCAD drawings, so Load refuses the file with
' NotSupportedException; nothing is drawn or made up in its place.

Namespace Aspose.CAD

    Public Class License
        Public Sub SetLicense(licenseName As String)
            LicenseCheck.Refuse("Aspose.CAD", licenseName)
        End Sub
    End Class

    Public Structure Color
        Friend ReadOnly Value As Integer
        Private Sub New(argb As Integer)
            Value = argb
        End Sub
        Public Shared ReadOnly Property White As Color = New Color(-1)
    End Structure

    Public Class Image
        Implements IDisposable

        Private Sub New()
        End Sub

        Public Shared Function Load(fileName As String) As Image
            If Not File.Exists(fileName) Then Throw New FileNotFoundException("Drawing not found.", fileName)
            Throw New NotSupportedException("CAD drawings are not read by this stand-in: " & Path.GetFileName(fileName))
        End Function

        Public Sub Save(fileName As String, options As ImageOptions.PdfOptions)
            Throw New NotSupportedException("CAD drawings are not rendered by this stand-in.")
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace

Namespace Aspose.CAD.ImageOptions

    Public Class CadRasterizationOptions
        Public Property BackgroundColor As Color = Color.White
        Public Property PageWidth As Single
        Public Property PageHeight As Single
    End Class

    Public Class PdfOptions
        Public Property VectorRasterizationOptions As CadRasterizationOptions
    End Class

End Namespace
