' Stand-in for ICSharpCode.TextEditor.Document (the document, syntax modes and highlighting
' strategies of the ICSharpCode text editor): .xshd syntax modes are read from this assembly's
' resources and from the folders of the registered file providers; a strategy holds the rule sets
' (delimiters, spans, key words) that the editor colours the text by.
Imports System.Drawing
Imports System.IO
Imports System.Xml

Namespace ICSharpCode.TextEditor.Document

    ''' <summary>The text of an editor; changes go straight to its text area.</summary>
    Public Class DefaultDocument

        Private ReadOnly _Editor As TextEditorControl

        Friend Sub New(ByVal editor As TextEditorControl)
            _Editor = editor
        End Sub

        ''' <summary>Replaces length characters at offset by the text.</summary>
        Public Sub Replace(ByVal offset As Integer, ByVal length As Integer, ByVal text As String)
            Dim area = _Editor.ActiveTextAreaControl.TextArea
            If offset < 0 OrElse length < 0 OrElse offset + length > area.TextLength Then Throw New ArgumentOutOfRangeException(NameOf(offset))
            area.ReplaceText(offset, length, If(text, String.Empty))
        End Sub

    End Class

    ''' <summary>How a word, span or key word is shown.</summary>
    Friend Class HighlightColor
        Friend Property Color As Color = Color.Black
        Friend Property Bold As Boolean
        Friend Property Italic As Boolean

        Friend Shared Function FromXml(ByVal el As XmlElement) As HighlightColor
            Dim c As New HighlightColor
            If el.HasAttribute("color") Then
                Dim name = el.GetAttribute("color")
                c.Color = If(name.StartsWith("#"), ColorTranslator.FromHtml(name), Color.FromName(name))
            End If
            If el.HasAttribute("bold") Then c.Bold = Boolean.Parse(el.GetAttribute("bold"))
            If el.HasAttribute("italic") Then c.Italic = Boolean.Parse(el.GetAttribute("italic"))
            Return c
        End Function
    End Class

    ''' <summary>A stretch from Begin to End (or to the line end) shown in one colour.</summary>
    Friend Class Span
        Friend Property Name As String
        Friend Property Begin As String
        Friend Property [End] As String
        Friend Property StopEOL As Boolean
        Friend Property Color As HighlightColor
    End Class

    ''' <summary>
    ''' A rule set of a syntax mode: its delimiters (indexed by character code), spans and key
    ''' words.
    ''' </summary>
    Public Class HighlightRuleSet
        Friend Property Name As String
        Friend Property IgnoreCase As Boolean
        Public Property Delimiters As Boolean() = New Boolean(255) {}
        Friend ReadOnly Property Spans As New List(Of Span)
        Friend ReadOnly Property KeyWords As New Dictionary(Of String, HighlightColor)(StringComparer.Ordinal)

        Friend Function IsDelimiter(ByVal c As Char) As Boolean
            Dim code = AscW(c)
            Return Char.IsWhiteSpace(c) OrElse (code < Delimiters.Length AndAlso Delimiters(code))
        End Function

        Friend Function FindKeyWord(ByVal word As String) As HighlightColor
            Dim color As HighlightColor = Nothing
            KeyWords.TryGetValue(If(IgnoreCase, word.ToUpperInvariant(), word), color)
            Return color
        End Function
    End Class

    ''' <summary>A syntax mode read from an .xshd definition.</summary>
    Public Class DefaultHighlightingStrategy

        Friend Property Name As String
        Public ReadOnly Property Rules As New List(Of HighlightRuleSet)

        Friend Shared Function Load(ByVal xml As String) As DefaultHighlightingStrategy
            Dim doc As New XmlDocument()
            doc.LoadXml(xml)
            Dim root = doc.DocumentElement
            Dim strategy As New DefaultHighlightingStrategy With {.Name = root.GetAttribute("name")}
            For Each ruleSetElement As XmlElement In root.GetElementsByTagName("RuleSet")
                Dim ruleSet As New HighlightRuleSet With {.Name = ruleSetElement.GetAttribute("name")}
                If ruleSetElement.HasAttribute("ignorecase") Then ruleSet.IgnoreCase = Boolean.Parse(ruleSetElement.GetAttribute("ignorecase"))
                For Each child As XmlNode In ruleSetElement.ChildNodes
                    Dim el = TryCast(child, XmlElement)
                    If el Is Nothing Then Continue For
                    Select Case el.Name
                        Case "Delimiters"
                            For Each c In el.InnerText
                                If AscW(c) < ruleSet.Delimiters.Length Then ruleSet.Delimiters(AscW(c)) = True
                            Next
                        Case "Span"
                            Dim span As New Span With {.Name = el.GetAttribute("name"), .Color = HighlightColor.FromXml(el)}
                            span.StopEOL = el.HasAttribute("stopateol") AndAlso Boolean.Parse(el.GetAttribute("stopateol"))
                            span.Begin = el.Item("Begin")?.InnerText
                            span.End = el.Item("End")?.InnerText
                            If Not String.IsNullOrEmpty(span.Begin) Then ruleSet.Spans.Add(span)
                        Case "KeyWords"
                            Dim color = HighlightColor.FromXml(el)
                            For Each key As XmlElement In el.GetElementsByTagName("Key")
                                Dim word = key.GetAttribute("word")
                                ruleSet.KeyWords(If(ruleSet.IgnoreCase, word.ToUpperInvariant(), word)) = color
                            Next
                    End Select
                Next
                strategy.Rules.Add(ruleSet)
            Next
            Return strategy
        End Function

        ''' <summary>
        ''' The coloured stretches of a text (start, length, colour), by the first rule set: spans
        ''' first, then the words between delimiters that are key words.
        ''' </summary>
        Friend Function GetColouredRanges(ByVal text As String) As List(Of Tuple(Of Integer, Integer, HighlightColor))
            Dim result As New List(Of Tuple(Of Integer, Integer, HighlightColor))
            If Rules.Count = 0 Then Return result
            Dim ruleSet = Me.Rules(0)
            Dim comparison = If(ruleSet.IgnoreCase, StringComparison.OrdinalIgnoreCase, StringComparison.Ordinal)
            Dim i = 0
            Dim wordStart = -1
            While i <= text.Length
                Dim span As Span = Nothing
                If i < text.Length Then span = ruleSet.Spans.FirstOrDefault(Function(s) String.Compare(text, i, s.Begin, 0, s.Begin.Length, comparison) = 0)
                If i = text.Length OrElse span IsNot Nothing OrElse ruleSet.IsDelimiter(text(i)) Then
                    If wordStart >= 0 Then
                        Dim color = ruleSet.FindKeyWord(text.Substring(wordStart, i - wordStart))
                        If color IsNot Nothing Then result.Add(Tuple.Create(wordStart, i - wordStart, color))
                        wordStart = -1
                    End If
                    If span IsNot Nothing Then
                        Dim endAt As Integer
                        If span.StopEOL OrElse String.IsNullOrEmpty(span.End) Then
                            endAt = text.IndexOfAny(New Char() {ControlChars.Cr, ControlChars.Lf}, i)
                            If endAt < 0 Then endAt = text.Length
                        Else
                            endAt = text.IndexOf(span.End, i + span.Begin.Length, comparison)
                            endAt = If(endAt < 0, text.Length, endAt + span.End.Length)
                        End If
                        result.Add(Tuple.Create(i, endAt - i, span.Color))
                        i = endAt
                        Continue While
                    End If
                ElseIf wordStart < 0 Then
                    wordStart = i
                End If
                i += 1
            End While
            Return result
        End Function

    End Class

    ''' <summary>Gives the .xshd definitions of a folder, by syntax mode name.</summary>
    Public Class FileSyntaxModeProvider

        Private ReadOnly _Directory As String

        Public Sub New(ByVal syntaxModeDirectory As String)
            _Directory = syntaxModeDirectory
        End Sub

        ''' <summary>The definition of the named mode, read anew from its file, or Nothing.</summary>
        Friend Function FindDefinition(ByVal name As String) As String
            If Not Directory.Exists(_Directory) Then Return Nothing
            For Each file In Directory.GetFiles(_Directory, "*.xshd")
                Dim xml = IO.File.ReadAllText(file)
                Try
                    Dim doc As New XmlDocument()
                    doc.LoadXml(xml)
                    If String.Equals(doc.DocumentElement.GetAttribute("name"), name, StringComparison.OrdinalIgnoreCase) Then Return xml
                Catch ex As XmlException
                End Try
            Next
            Return Nothing
        End Function

    End Class

    ''' <summary>
    ''' Finds the highlighting strategy of a syntax mode: from the last registered file provider
    ''' that has it, else from the modes built into this assembly. Strategies are kept until
    ''' ReloadSyntaxModes.
    ''' </summary>
    Public Class HighlightingManager

        Private Shared ReadOnly _Manager As New HighlightingManager
        Private ReadOnly _Providers As New List(Of FileSyntaxModeProvider)
        Private ReadOnly _Loaded As New Dictionary(Of String, DefaultHighlightingStrategy)(StringComparer.OrdinalIgnoreCase)

        Private Sub New()
        End Sub

        Public Shared ReadOnly Property Manager As HighlightingManager
            Get
                Return _Manager
            End Get
        End Property

        Public Sub AddSyntaxModeFileProvider(ByVal syntaxModeFileProvider As FileSyntaxModeProvider)
            SyncLock _Loaded
                _Providers.Add(syntaxModeFileProvider)
                _Loaded.Clear()
            End SyncLock
        End Sub

        Public Sub ReloadSyntaxModes()
            SyncLock _Loaded
                _Loaded.Clear()
            End SyncLock
        End Sub

        ''' <summary>The strategy of the named mode, or Nothing when no provider has it.</summary>
        Public Function FindHighlighter(ByVal name As String) As DefaultHighlightingStrategy
            SyncLock _Loaded
                Dim strategy As DefaultHighlightingStrategy = Nothing
                If _Loaded.TryGetValue(name, strategy) Then Return strategy
                Dim xml As String = Nothing
                For i = _Providers.Count - 1 To 0 Step -1
                    xml = _Providers(i).FindDefinition(name)
                    If xml IsNot Nothing Then Exit For
                Next
                If xml Is Nothing Then xml = FindBuiltInDefinition(name)
                If xml Is Nothing Then Return Nothing
                strategy = DefaultHighlightingStrategy.Load(xml)
                _Loaded(name) = strategy
                Return strategy
            End SyncLock
        End Function

        Private Shared Function FindBuiltInDefinition(ByVal name As String) As String
            Dim asm = GetType(HighlightingManager).Assembly
            For Each resourceName In asm.GetManifestResourceNames()
                If Not resourceName.EndsWith(".xshd", StringComparison.OrdinalIgnoreCase) Then Continue For
                Using reader As New StreamReader(asm.GetManifestResourceStream(resourceName))
                    Dim xml = reader.ReadToEnd()
                    Dim doc As New XmlDocument()
                    doc.LoadXml(xml)
                    If String.Equals(doc.DocumentElement.GetAttribute("name"), name, StringComparison.OrdinalIgnoreCase) Then Return xml
                End Using
            Next
            Return Nothing
        End Function

    End Class

End Namespace
