' Stand-in for ICSharpCode.TextEditor (the ICSharpCode text editor control): a WinForms control that
' holds a text area (a RichTextBox) and colours its text by the syntax mode set with SetHighlighting
' (key words, spans and delimiters of an .xshd definition, see Document.vb).
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports ICSharpCode.TextEditor.Document

Namespace ICSharpCode.TextEditor

    Public Class TextEditorControl
        Inherits UserControl

        Private ReadOnly _TextAreaControl As TextAreaControl
        Private ReadOnly _Document As DefaultDocument

        Public Sub New()
            ' The editor writes in a fixed-width font unless it is given another (Courier New, 10pt).
            Me.Font = New Font("Courier New", 10.0F)
            _TextAreaControl = New TextAreaControl(Me) With {.Dock = DockStyle.Fill}
            _Document = New DefaultDocument(Me)
            Me.Controls.Add(_TextAreaControl)
        End Sub

        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public ReadOnly Property ActiveTextAreaControl As TextAreaControl
            Get
                Return _TextAreaControl
            End Get
        End Property

        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public ReadOnly Property Document As DefaultDocument
            Get
                Return _Document
            End Get
        End Property

        <Browsable(True), EditorBrowsable(EditorBrowsableState.Always), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
        Public Overrides Property Text As String
            Get
                Return _TextAreaControl.TextArea.Text
            End Get
            Set(value As String)
                _TextAreaControl.TextArea.Text = value
            End Set
        End Property

        ''' <summary>The encoding the text is loaded and saved with (Nothing: the default).</summary>
        Public Property Encoding As System.Text.Encoding

        ' The markers below are kept as set; the RichTextBox draws none of them.
        Public Property ShowEOLMarkers As Boolean
        Public Property ShowInvalidLines As Boolean
        Public Property ShowSpaces As Boolean
        Public Property ShowTabs As Boolean
        Public Property ShowVRuler As Boolean

        ''' <summary>Colours the text by the named syntax mode from the highlighting manager.</summary>
        Public Sub SetHighlighting(ByVal name As String)
            _TextAreaControl.TextArea.Highlighting = HighlightingManager.Manager.FindHighlighter(name)
        End Sub

    End Class

    Public Class TextAreaControl
        Inherits Panel

        Private ReadOnly _TextArea As TextArea

        Friend Sub New(ByVal editor As TextEditorControl)
            _TextArea = New TextArea() With {.Dock = DockStyle.Fill}
            Me.Controls.Add(_TextArea)
        End Sub

        Public ReadOnly Property TextArea As TextArea
            Get
                Return _TextArea
            End Get
        End Property

    End Class

    ''' <summary>
    ''' The text area: a RichTextBox that re-colours its text whenever it changes, by the strategy
    ''' in Highlighting.
    ''' </summary>
    Public Class TextArea
        Inherits RichTextBox

        Private _Highlighting As DefaultHighlightingStrategy
        Private _Colouring As Boolean

        Friend Sub New()
            Me.AcceptsTab = True
            Me.WordWrap = False
            Me.DetectUrls = False
            Me.HideSelection = False
        End Sub

        Friend Property Highlighting As DefaultHighlightingStrategy
            Get
                Return _Highlighting
            End Get
            Set(value As DefaultHighlightingStrategy)
                _Highlighting = value
                Recolour()
            End Set
        End Property

        Friend Sub ReplaceText(ByVal offset As Integer, ByVal length As Integer, ByVal text As String)
            Me.Select(offset, length)
            Me.SelectedText = text
        End Sub

        Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
            If Not _Colouring Then Recolour()
            MyBase.OnTextChanged(e)
        End Sub

        ''' <summary>Puts the strategy's colours on the text; the caret and selection stay.</summary>
        Private Sub Recolour()
            If _Colouring Then Return
            _Colouring = True
            Try
                Dim selStart = Me.SelectionStart, selLength = Me.SelectionLength
                Dim plain = New Font(Me.Font, FontStyle.Regular)
                Me.SelectAll()
                Me.SelectionColor = Me.ForeColor
                Me.SelectionFont = plain
                If _Highlighting IsNot Nothing Then
                    For Each range In _Highlighting.GetColouredRanges(Me.Text)
                        Me.Select(range.Item1, range.Item2)
                        Me.SelectionColor = range.Item3.Color
                        Dim style = FontStyle.Regular
                        If range.Item3.Bold Then style = style Or FontStyle.Bold
                        If range.Item3.Italic Then style = style Or FontStyle.Italic
                        Me.SelectionFont = New Font(Me.Font, style)
                    Next
                End If
                Me.Select(selStart, selLength)
            Finally
                _Colouring = False
            End Try
        End Sub

    End Class

End Namespace
