' A dialog that lists every entry in MyApplication.OpenedDocuments with a small icon and its
' title, then closes with OK through the exit button or Cancel through the cancel button.
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Client.Common


Namespace UserInterface.Forms
Public Class OpenedDocuments


#Region "Constructor"
    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Me.MainLabelX.Text = Label.GetLabel("@General_SeveralDocumentsAreStillOpen")
        Me.ExitButtonX.Text = Label.GetLabel("@general_exit")
        Me.CancelButtonX.Text = Label.GetLabel("@general_cancel")
        Me.Text = Label.GetLabel("@Document_OpenDocuments")


    End Sub
#End Region

#Region "Control Events"

    ''' <summary>
    ''' Both lists are cleared first because each item takes the index of the image added just
    ''' before it, so leftover images would shift every index.
    ''' </summary>
    Private Sub OpenedDocuments_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.OpenedDocumentListViewEx.Items.Clear()
        Me.OpenedDocumentImageList.Images.Clear()


        For Each docPair As KeyValuePair(Of Integer, Document) In MyApplication.OpenedDocuments
            Dim doc As Document = docPair.Value
            Dim bmp As Bitmap = Nothing
            If doc IsNot Nothing Then
                Try
                    ' If the icon lookup throws, the error is logged and the document gets the
                    ' default bitmap; a Nothing document also gets that bitmap and an item with no
                    ' title.
                    bmp = Icons.DocumentImages.GetBitmapForDocument_ByDocument(doc, Enums.ImageResolution.Small, doc.Image, doc.Extension, True, doc)
                Catch ex As Exception
                    Log.LogException.MultipleLog(MyApplication.Provider, "135025", ex.ToString, Log.ExceptionType.All_Internal, True, 3)
                End Try
            End If
            If bmp Is Nothing Then
                bmp = My.Resources.Document_16x16
            End If
            Me.OpenedDocumentImageList.Images.Add(bmp)
            Dim item As New ListViewItem
            If doc IsNot Nothing Then item.Text = doc.Title
            ' The Tag holds the dictionary key, not the Document itself.
            item.Tag = docPair.Key
            ' For example, the third document adds the third image, so Count is 3 and its index is
            ' 2.
            item.ImageIndex = Me.OpenedDocumentImageList.Images.Count - 1
            Me.OpenedDocumentListViewEx.Items.Add(item)
        Next


    End Sub


    Private Sub ExitButtonX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitButtonX.Click
        ' A modal caller gets OK back from ShowDialog; the cancel handler returns Cancel the same
        ' way.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub


    Private Sub CancelButtonX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButtonX.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub


#End Region

End Class
End Namespace
