' The title panel of the documents the client opens (GartaNiaObjectDocumentBase) and the test of
' whether the edited object changed, written from their callers in 008 (SynonymEditField,
' LabelItemEditFieldNew and their designer files).
Namespace Global.GartaNia.Client.UserInterface.BaseClasses

    ''' <summary>
    ''' The panel at the top of a document: a caption, a sub caption under it and an image beside them.
    ''' </summary>
    Public Class DocumentTopPanel
        Inherits System.Windows.Forms.Panel

        Private ReadOnly _Picture As New System.Windows.Forms.PictureBox() With {.Dock = System.Windows.Forms.DockStyle.Left, .Width = 48, .SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage}
        Private ReadOnly _Caption As New System.Windows.Forms.Label() With {.Dock = System.Windows.Forms.DockStyle.Top, .Height = 26, .AutoEllipsis = True}
        Private ReadOnly _SubCaption As New System.Windows.Forms.Label() With {.Dock = System.Windows.Forms.DockStyle.Fill, .AutoEllipsis = True}

        Public Sub New()
            Height = 56
            _Caption.Font = New System.Drawing.Font(_Caption.Font.FontFamily, 11.0!, System.Drawing.FontStyle.Bold)
            Controls.Add(_SubCaption)
            Controls.Add(_Caption)
            Controls.Add(_Picture)
        End Sub

        Public Property Caption As String
            Get
                Return _Caption.Text
            End Get
            Set(value As String)
                _Caption.Text = value
            End Set
        End Property

        Public Property SubCaption As String
            Get
                Return _SubCaption.Text
            End Get
            Set(value As String)
                _SubCaption.Text = value
            End Set
        End Property

        Public Property Image As System.Drawing.Image
            Get
                Return _Picture.Image
            End Get
            Set(value As System.Drawing.Image)
                _Picture.Image = value
            End Set
        End Property
    End Class

    Partial Public Class GartaNiaObjectDocumentBase

        ''' <summary>The title panel; it shows TopPanelTitle, TopPanelSubTitle and TopPanelImage once the document is loaded.</summary>
        Protected Friend ReadOnly DocumentBaseTopPanel As New DocumentTopPanel() With {.Dock = System.Windows.Forms.DockStyle.Top, .Name = "DocumentBaseTopPanel"}

        Public Sub New()
            Controls.Add(DocumentBaseTopPanel)
            AddHandler Load, Sub(sender As Object, e As EventArgs)
                                 DocumentBaseTopPanel.Caption = TopPanelTitle
                                 DocumentBaseTopPanel.SubCaption = TopPanelSubTitle
                                 DocumentBaseTopPanel.Image = TopPanelImage
                             End Sub
        End Sub

        ''' <summary>True when the edited object was changed (IsModified); showMessage is not used, nothing is shown.</summary>
        Protected Function ObjectHasBeenAltered(showMessage As Boolean) As Boolean
            Return IsModified
        End Function
    End Class

End Namespace
