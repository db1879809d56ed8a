' Turns a highlighting text editor into a query editor with word completion drawn from
' CustomKeyList and SQL highlighting extended with those keys. Ctrl+Space runs ComplementWord,
' which uses DeterminePositions to mark the span between the nearest preceding delimiter and the
' caret, filters the keys by that prefix, and then either replaces the span directly or opens
' IntelliListView. CommitIntelliList and CancelIntelliList set _DoInsert and move focus back to
' the editor, so the list's Leave handler reads that flag and inserts the chosen tag over the
' stored span. RefreshHighlighting writes a customised SQL-Mode.xshd under TempFolderPath and
' fills _TextDelimiterList, so it has to run before completion: until then the delimiter list is
' Nothing.
Imports Microsoft.VisualBasic
Imports System.Windows.Forms
Imports ICSharpCode.TextEditor
Imports System.Text
Imports ICSharpCode.TextEditor.Document
Imports GartaNia.Workflow.Activities
Imports System.IO
Imports System.Xml
Imports System.ComponentModel

Public Class QueryEditor

    ''' <summary>
    ''' Re-raises MouseDown from the inner text area, so the sender is that text area rather than
    ''' this control.
    ''' </summary>
    Public Delegate Sub CustomMouseDownEventHandler(ByVal sender As Object, ByVal args As System.Windows.Forms.MouseEventArgs)
    Public Event CustomMouseDown As CustomMouseDownEventHandler
    Public Event CustomKeyPressed As EventHandler

#Region "Private Members"

    ''' <summary>
    ''' Decides whether the Leave handler inserts the selected list item: ComplementWord and
    ''' CommitIntelliList set it True, CancelIntelliList sets it False.
    ''' </summary>
    Private _DoInsert As Boolean
    ''' <summary>
    ''' Bounds of the span that completion replaces: _LastPosition is the caret, and _FirstPosition
    ''' is the index just after the closest delimiter before it.
    ''' </summary>
    Private _LastPosition As Integer
    Private _FirstPosition As Integer
    Private _CustomKeyList As List(Of String) = New List(Of String)
    ''' <summary>
    ''' Makes the file provider get registered with the highlighting manager only once; later
    ''' refreshes reload instead.
    ''' </summary>
    Private _FirstTime As Boolean = True
    Private _TextDelimiterList As List(Of Char)

#End Region

#Region "Constructors"

    Public Sub New()

        ' With an empty path, Path.Combine(TempFolderPath, "Custom") gives the relative folder
        ' "Custom".
        TempFolderPath = String.Empty

        Me.InitializeComponent()

        AddHandler Me.HighlightTextEditor.ActiveTextAreaControl.TextArea.MouseDown, AddressOf HighlightTextEditor_MouseDownEventCustom

    End Sub

#End Region

#Region "Exposed Methods"

    Private Sub HighlightTextEditor_MouseDownEventCustom(ByVal sender As Object, ByVal args As System.Windows.Forms.MouseEventArgs)

        RaiseEvent CustomMouseDown(sender, args)

    End Sub

    Private Sub me_KeyPressEvent(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles HighlightTextEditor.CustomKeyPressEvent

        'Alt + X
        If e.Alt And e.KeyValue = 88 Then
            e.Handled = False
            Return
        End If

        If e.KeyCode = Keys.Down Then
            IntelliListView.Focus()
        End If

        ' VB's And binds tighter than Or, so this reads ((Ctrl And Space) Or key=190) AndAlso
        ' key<>190; a period (190) makes the left side true but fails the right side, so only
        ' Ctrl+Space gets through.
        If ((Control.ModifierKeys And Keys.Control) = Keys.Control And e.KeyCode = Keys.Space Or e.KeyValue = 190) AndAlso e.KeyValue <> 190 Then

            'If Ctrl+Space is pressed, let's call the word complementation procedure
            ComplementWord()
            e.SuppressKeyPress = True
            e.Handled = True

        End If

        ' Raised for every key that reaches this point, including Ctrl+Space after completion.
        RaiseEvent CustomKeyPressed(Me, EventArgs.Empty)

    End Sub

    Private Sub IntelliListView_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles IntelliListView.DoubleClick

        CommitIntelliList()

    End Sub

    Private Sub lstv_Commands_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles IntelliListView.Leave

        Dim au_nwptag As String

        ' Runs whenever the list loses focus, including after Commit or Cancel refocus the editor;
        ' only a selection with _DoInsert True is inserted.
        If (IntelliListView.SelectedItems.Count > 0 And _DoInsert = True) Then

            ' Items built by ComplementWord carry the GetTag(True) tag; an untagged item falls
            ' back to GetTag() on its text.
            If (IntelliListView.SelectedItems(0).Tag Is Nothing) Then

                au_nwptag = New WorkflowProperty(IntelliListView.SelectedItems.Item(0).Text, Nothing).GetTag()

                Me.InsertTextInLastDeterminedPosition(au_nwptag)

            Else

                Me.InsertTextInLastDeterminedPosition(IntelliListView.SelectedItems(0).Tag.ToString)

            End If

            IntelliListView.Hide()

        Else

            IntelliListView.Hide()

        End If

        ' Raised whether or not anything was inserted.
        RaiseEvent IntelliListClosed()

    End Sub

    Private Sub lstv_Commands_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles IntelliListView.KeyDown

        ' Both branches end by focusing the editor, which fires the list's Leave handler to insert
        ' or discard.
        If e.KeyCode = Keys.Escape Or e.KeyCode = Keys.Back Then

            CancelIntelliList()
            e.Handled = True

        End If

        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Space Then

            CommitIntelliList()

            e.Handled = True

        End If

    End Sub

    ''' <summary>
    ''' Example: text "SELECT ab" with the caret at 9; the space at index 6 makes PreviusIndexOf
    ''' return 7, so the span is 7..9 ("ab"). The largest result over all delimiters wins, and 0
    ''' means the span starts at the beginning of the text.
    ''' </summary>
    Public Sub DeterminePositions(Optional ByVal fromContextMenu As Boolean = False)

        _LastPosition = HighlightTextEditor.SelectionStart
        _FirstPosition = 0

        ' An empty span makes a later insert go at the caret without replacing anything.
        If fromContextMenu Then

            _FirstPosition = _LastPosition
            Return

        End If


        For Each ch As Char In _TextDelimiterList

            Dim previousIndexOfChar As Integer = PreviusIndexOf(ch)

            If previousIndexOfChar > _FirstPosition Then
                _FirstPosition = previousIndexOfChar
            End If

        Next

    End Sub

    ''' <summary>
    ''' Inserts the text at the last determined position
    ''' </summary>
    ''' <param name="textToInsert"></param>
    ''' <remarks></remarks>
    Public Sub InsertTextInLastDeterminedPosition(ByVal textToInsert As String)

        ' Replaces _LastPosition - _FirstPosition characters, so an empty span is a plain insert.
        HighlightTextEditor.Document.Replace(_FirstPosition, (_LastPosition - _FirstPosition), textToInsert)

        If (IntelliListView.SelectedItems.Count > 0) Then

            'Place the cursor at the end of the inserted tag
            HighlightTextEditor.SetPosition(_FirstPosition + textToInsert.Length)

        End If

    End Sub

#End Region

#Region "Private Methods"

    Private Sub ComplementWord()

        Try

            IntelliListView.Items.Clear()
            Dim listWidth As Integer = 200
            Dim componentName As String

            Dim toolTip As New ToolTip
            toolTip.AutoPopDelay = 5000
            toolTip.InitialDelay = 1000
            toolTip.ReshowDelay = 500
            toolTip.ShowAlways = True

            Me.DeterminePositions()

            componentName = HighlightTextEditor.Text.Substring(_FirstPosition, _LastPosition - _FirstPosition)

            For Each item As String In Me.CustomKeyList

                ' Matches on the raw key or on its tag, ignoring case; an empty prefix matches
                ' every key.
                Dim wfproptag As String = New WorkflowProperty(item, Nothing).GetTag(True)

                If item.ToLower.StartsWith(componentName.ToLower) OrElse wfproptag.ToLower.StartsWith(componentName.ToLower) Then

                    Dim lvwItem As ListViewItem = New ListViewItem(item, 0)
                    lvwItem.Tag = wfproptag

                    IntelliListView.Items.Add(lvwItem)

                End If

            Next

            ' With no match nothing is shown and the text stays as typed.
            If (IntelliListView.Items.Count = 0) Then Exit Sub

            ' A single match is written straight in as its tag, with no list.
            If IntelliListView.Items.Count = 1 Then

                Dim completeName As String = New WorkflowProperty(IntelliListView.Items.Item(0).Text, Nothing).GetTag(True)

                HighlightTextEditor.Document.Replace(_FirstPosition, (_LastPosition - _FirstPosition), completeName)

                Dim cursorPosition As Integer = (_FirstPosition + completeName.Length)

                'Place the cursor at the end of the inserted tag
                HighlightTextEditor.SetPosition(cursorPosition)

            Else

                ' True by default, so losing focus any way other than Cancel still inserts the
                ' selection.
                _DoInsert = True

                Dim parentEditorHeigth As Integer = HighlightTextEditor.Size.Height
                Dim parentEditorWidth As Integer = HighlightTextEditor.Size.Width
                IntelliListView.Width = listWidth

                ' Places the list one line below the caret, flips it above when it would pass the
                ' bottom edge, and shifts it left when it would pass the right edge. Example:
                ' height 300, list 100, caret Y 240, font 15: 255 + 100 > 300, so Y = 255 - 107.5,
                ' which is stored as 148.
                Dim selectStartPoint As Point = HighlightTextEditor.GetPositionFromCharIndex(HighlightTextEditor.SelectionStart)

                'Making room to show all the Intellilist
                selectStartPoint.Y += HighlightTextEditor.Font.Height

                If (selectStartPoint.Y + IntelliListView.Height > parentEditorHeigth) Then

                    selectStartPoint.Y -= IntelliListView.Height + (HighlightTextEditor.Font.Height / 2)

                End If

                If (selectStartPoint.X + IntelliListView.Width > parentEditorWidth) Then

                    selectStartPoint.X -= IntelliListView.Width

                End If

                IntelliListView.Location = selectStartPoint

                ShowIntelliList()

            End If


        Catch ex As Exception
            ' Any exception ends completion quietly; the message is only kept in a local.
            Dim errorMessage As String = ex.Message
        End Try

    End Sub

    ''' <summary>
    ''' Scans back from the caret and returns the 1-based position of the nearest matching
    ''' character, which equals the 0-based index just after it; 0 when the character is not found.
    ''' The Char argument is converted to this String parameter.
    ''' </summary>
    Private Function PreviusIndexOf(ByVal character As String) As Integer

        For i = HighlightTextEditor.SelectionStart To 1 Step -1

            If (HighlightTextEditor.Text.Substring(i - 1, 1) = character) Then

                Return i

            End If

        Next

        Return 0

    End Function

#End Region

#Region "Properties"

    ''' <summary>
    ''' Hidden from the designer and from serialization; RefreshHighlighting has to run again for
    ''' new keys to be highlighted.
    ''' </summary>
    <Browsable(False), System.Xml.Serialization.XmlIgnore(), DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property CustomKeyList() As List(Of String)

        Get

            Return _CustomKeyList

        End Get
        Set(ByVal value As List(Of String))

            _CustomKeyList = value

        End Set

    End Property

    <Browsable(False), System.Xml.Serialization.XmlIgnore(), DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property QueryText() As String

        Get

            Return HighlightTextEditor.Text

        End Get
        Set(ByVal value As String)

            HighlightTextEditor.Text = value

        End Set

    End Property

    Public ReadOnly Property SelectionStart() As Integer

        Get

            Return HighlightTextEditor.SelectionStart

        End Get

    End Property

    ''' <summary>
    ''' Root of the "Custom" folder where the generated syntax file is written and read.
    ''' </summary>
    Public Property TempFolderPath As String

#End Region

    ''' <summary>
    ''' Builds a WFProperties KeyWords element (bold, maroon) under the first RuleSet of the
    ''' template, so the template needs at least one RuleSet.
    ''' </summary>
    Private Shared Function AppendWFPropertiesKeyWordXmlNode(ByVal XmlDocument As System.Xml.XmlDocument) As XmlNode

        Dim keyWordXmlNode As XmlNode = XmlDocument.CreateElement("KeyWords")
        keyWordXmlNode = XmlDocument.GetElementsByTagName("RuleSet")(0).AppendChild(keyWordXmlNode)
        Dim keyWordXmlAttribute As XmlAttribute = XmlDocument.CreateAttribute("name")
        keyWordXmlAttribute.Value = "WFProperties"
        keyWordXmlNode.Attributes.Append(keyWordXmlAttribute)
        keyWordXmlAttribute = XmlDocument.CreateAttribute("bold")
        keyWordXmlAttribute.Value = "true"
        keyWordXmlNode.Attributes.Append(keyWordXmlAttribute)
        keyWordXmlAttribute = XmlDocument.CreateAttribute("italic")
        keyWordXmlAttribute.Value = "false"
        keyWordXmlNode.Attributes.Append(keyWordXmlAttribute)
        keyWordXmlAttribute = XmlDocument.CreateAttribute("color")
        keyWordXmlAttribute.Value = "Maroon"
        keyWordXmlNode.Attributes.Append(keyWordXmlAttribute)

        Return keyWordXmlNode

    End Function

    ''' <summary>
    ''' Adds one Key element whose word attribute holds the given text.
    ''' </summary>
    Private Shared Sub AppendKeyXmlNode(ByVal xmlDocument As XmlDocument, ByVal keyWordXmlNode As XmlNode, ByVal word As String)

        Dim workflowPropertyXmlNode As XmlNode
        Dim keyXmlAttribute As XmlAttribute

        workflowPropertyXmlNode = xmlDocument.CreateElement("Key")
        workflowPropertyXmlNode = keyWordXmlNode.AppendChild(workflowPropertyXmlNode)
        keyXmlAttribute = xmlDocument.CreateAttribute("word")
        keyXmlAttribute.Value = word
        workflowPropertyXmlNode.Attributes.Append(keyXmlAttribute)

    End Sub

    Public Function IsIntelliListVisible() As Boolean

        Return IntelliListView.Visible

    End Function

    ''' <summary>
    ''' Differs from CommitIntelliList only in _DoInsert; the focus change is what triggers the
    ''' Leave handler.
    ''' </summary>
    Public Sub CancelIntelliList()

        _DoInsert = False
        IntelliListView.Hide()
        HighlightTextEditor.Focus()

    End Sub

    Public Sub CommitIntelliList()

        _DoInsert = True
        IntelliListView.Hide()
        HighlightTextEditor.Focus()

    End Sub

    ''' <summary>
    ''' Selecting the first item lets Enter or Space commit it at once.
    ''' </summary>
    Private Sub ShowIntelliList()

        IntelliListView.Visible = True
        IntelliListView.Focus()
        IntelliListView.Items.Item(0).Selected = True

        RaiseEvent IntelliListOpened()

    End Sub

    Public Event IntelliListOpened()
    Public Event IntelliListClosed()

    ''' <summary>
    ''' Copies the embedded SQL-Mode.xshd from the TextEditor assembly, adds each key's tag as a
    ''' highlighted keyword, saves it under TempFolderPath\Custom and applies the "SQL" mode.
    ''' </summary>
    Public Sub RefreshHighlighting()

        Dim highloghtAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetAssembly(GetType(ICSharpCode.TextEditor.TextEditorControl))
        Dim targetSyntaxMode As String = "SQL"

        Dim fileName As String = "SQL-Mode.xshd"
        Dim syntaxModeFolderPath = Path.Combine(TempFolderPath, "Custom")
        Dim highloghtStream As Stream
        Dim codeTemplate As Text.StringBuilder
        Dim xmlDocument As XmlDocument

        highloghtStream = highloghtAssembly.GetManifestResourceStream(fileName)
        Using highloghtReader As New StreamReader(highloghtStream)
            codeTemplate = New StringBuilder(highloghtReader.ReadToEnd())
        End Using

        xmlDocument = New XmlDocument()
        xmlDocument.LoadXml(codeTemplate.ToString())

        If (CustomKeyList.Count > 0) Then

            Dim wfpropertiesKeyWordXmlNode As XmlNode = AppendWFPropertiesKeyWordXmlNode(xmlDocument)
            Dim workFlowProperty As WorkflowProperty

            For Each key As String In CustomKeyList

                workFlowProperty = New WorkflowProperty(key, Nothing)

                AppendKeyXmlNode(xmlDocument, wfpropertiesKeyWordXmlNode, workFlowProperty.GetTag)

            Next

        End If

        Dim delimitersNode As XmlNodeList = xmlDocument.GetElementsByTagName("Delimiters")

        If delimitersNode IsNot Nothing Then

            For Each node As XmlNode In delimitersNode

                ' With '.', '[' and ']' no longer delimiters, a word containing them stays one
                ' token, both for highlighting and for the completion prefix derived from these
                ' rules.
                node.InnerText = node.InnerText.Replace(".", "").Replace("[", "").Replace("]", "")

            Next

        End If

        If (Not System.IO.Directory.Exists(syntaxModeFolderPath)) Then

            System.IO.Directory.CreateDirectory(syntaxModeFolderPath)

        End If

        System.IO.File.WriteAllText(Path.Combine(syntaxModeFolderPath, fileName), xmlDocument.OuterXml)

        If (System.IO.Directory.Exists(syntaxModeFolderPath)) Then

            ' The first call registers a provider for the folder; later calls reload syntax modes
            ' so the rewritten file takes effect.
            If _FirstTime Then

                Dim fileSyntaxMode As New ICSharpCode.TextEditor.Document.FileSyntaxModeProvider(Path.Combine(TempFolderPath, "Custom"))
                HighlightingManager.Manager.AddSyntaxModeFileProvider(fileSyntaxMode)

                _FirstTime = False
                
            Else

                ICSharpCode.TextEditor.Document.HighlightingManager.Manager.ReloadSyntaxModes()

            End If

            HighlightTextEditor.SetHighlighting(targetSyntaxMode)

        End If

        ' Rebuilt after the mode is applied, so completion splits words by the same delimiters the
        ' highlighter uses.
        UpdateTextDelimiterList()

    End Sub

    ''' <summary>
    ''' Reloads and applies whatever file was last written, without rebuilding it from
    ''' CustomKeyList.
    ''' </summary>
    Public Sub BlindRefreshHighlighting()

        Dim targetSyntaxMode As String = "SQL"

        ICSharpCode.TextEditor.Document.HighlightingManager.Manager.ReloadSyntaxModes()
        HighlightTextEditor.SetHighlighting(targetSyntaxMode)

    End Sub

    Private Sub UpdateTextDelimiterList()

        ' Delimiters is a Boolean table indexed by character code; each True entry at index i
        ' becomes Chr(i), so a True at 32 adds a space.
        Dim delimiters() As Boolean = CType(HighlightingManager.Manager.FindHighlighter("SQL"), ICSharpCode.TextEditor.Document.DefaultHighlightingStrategy).Rules(0).Delimiters

        _TextDelimiterList = New List(Of Char)

        For i As Integer = 0 To delimiters.Count - 1

            If delimiters(i) = True Then
                _TextDelimiterList.Add(Chr(i))
            End If

        Next

        ' vbCrLf converts to its first character, vbCr, so the Contains check skips it as a
        ' duplicate; line breaks are added so a word at the start of a line begins after the
        ' break.
        Dim customLineDelimiters() As Char = {vbLf, vbCr, vbCrLf}

        For Each customLineDelimiter In customLineDelimiters

            If Not _TextDelimiterList.Contains(customLineDelimiter) Then
                _TextDelimiterList.Add(customLineDelimiter)
            End If

        Next

    End Sub

    Public Sub SetCursorPosition(ByVal index As Integer)

        HighlightTextEditor.SetPosition(index)

    End Sub

End Class
