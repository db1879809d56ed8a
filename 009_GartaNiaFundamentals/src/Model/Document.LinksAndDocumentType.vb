' Shared members of Document check that a provider was passed and then hand the work to
' provider.Document, returning its result unchanged, so callers do not need a Document instance.
' The instance method ExtractNativeDocumentVersionPlainText loads a web comment for the active
' version and turns its HTML into plain text through a fixed sequence: remove script, style and
' comment blocks, cut to a working length, replace tags, collapse whitespace, trim, decode
' entities, then truncate with an ellipsis. The four regex properties are created on first use and
' reused, and the two tag evaluators decide whether a tag becomes a space or a line break.
Imports GartaNia.Fundamentals.Interfaces
Imports System.Text.RegularExpressions
Imports System.Net


Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.CustomData
Imports GartaNia.Fundamentals.Model.Designer
Imports GartaNia.Fundamentals.Model.Miscellaneous
Imports GartaNia.Fundamentals.Model.Web

Namespace Model

    Partial Public Class Document
        Inherits GartaNiaObject


        ''' <summary>
        ''' Throws ArgumentNullException when provider is Nothing; otherwise the copy, and the
        ''' Document it returns, come from provider.Document.
        ''' </summary>
        Public Shared Function CopyActiveVersionToReadOnly(ByVal provider As Provider, ByVal documentId As Integer) As Document
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Return provider.Document.CopyActiveVersionToReadOnly(documentId)
        End Function


        ''' <summary>
        ''' Passes documentIds through as one string; the returned dictionary keyed by integer is
        ''' built by provider.Document, and callerSource defaults to General.
        ''' </summary>
        Public Shared Function ChangeStatus(ByVal provider As Provider, ByVal documentIds As String, ByVal newStatusId As Integer, ByVal changedOnDocumentFlow As Boolean, Optional callerSource As CallerSource = CallerSource.General) As GartaNiaDictionary(Of Integer, String)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Return provider.Document.ChangeStatus(documentIds, newStatusId, changedOnDocumentFlow, callerSource)
        End Function


        ''' <summary>
        ''' Only the Nothing check on provider happens here; the returned string comes from
        ''' provider.Document.
        ''' </summary>
        Public Shared Function UpdateLetterMergeSource(ByVal provider As Provider, ByVal documentId As Integer) As String
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Return provider.Document.UpdateLetterMergeSource(documentId)
        End Function

        ''' <summary>
        ''' Returns whatever link string provider.Document builds for documentId.
        ''' </summary>
        Public Shared Function CreateLinkToDocument(ByVal provider As Provider, ByVal documentId As Integer) As String
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Return provider.Document.CreateLinkToDocument(documentId)
        End Function

        Public Shared Function GetDocumentServiceUrl(ByVal provider As Provider) As String
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Return provider.Document.GetDocumentServiceUrl()
        End Function

        ''' <summary>
        ''' The optional shortcutId of 0 is forwarded as is; provider.Document decides what 0 means.
        ''' </summary>
        Public Shared Function CreateLinkToDNO(ByVal provider As Provider, ByVal documentId As Integer, ByVal action As TypeDNOShortcutAction, Optional ByVal shortcutId As Integer = 0) As String
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Return provider.Document.CreateLinkToDNO(documentId, action, shortcutId)
        End Function

        ''' <summary>
        ''' This overload targets a specific documentVersionId instead of a shortcut action.
        ''' </summary>
        Public Shared Function CreateLinkToDNO(ByVal provider As Provider, ByVal documentId As Integer, ByVal documentVersionId As Integer) As String
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Return provider.Document.CreateLinkToDNO(documentId, documentVersionId)
        End Function


        Public Shared Function ImplementMSOPproperties(ByVal provider As Provider, ByVal documentId As Integer, ByVal actionType As ActionType, ByVal comment As String) As String
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Return provider.Document.ImplementMSOPproperties(documentId, actionType, comment)
        End Function

        ''' <summary>
        ''' The Multiple variant takes ids as one string and returns a dictionary keyed by integer,
        ''' while the single variant returns one string.
        ''' </summary>
        Public Shared Function ImplementMSOPpropertiesMultiple(ByVal provider As Provider, ByVal documentIds As String, ByVal actionType As ActionType, ByVal comment As String) As GartaNiaDictionary(Of Integer, String)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Return provider.Document.ImplementMSOPpropertiesMultiple(documentIds, actionType, comment)
        End Function

        ''' <summary>
        ''' projectProfleId is forwarded unchanged, with its spelling kept, to the provider method
        ''' of the same name.
        ''' </summary>
        Public Shared Function ImplementMSOPpropertiesFromFile(ByVal provider As Provider, ByVal documentId As Integer, ByVal projectProfleId As Integer, ByVal actionType As ActionType, ByVal comment As String) As String
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Return provider.Document.ImplementMSOPpropertiesFromFile(documentId, projectProfleId, actionType, comment)
        End Function

        Public Shared Function ImplementMSOPpropertiesFromFileMultiple(ByVal provider As Provider, ByVal documentIds As String, ByVal projectProfleId As Integer, ByVal actionType As ActionType, ByVal comment As String) As GartaNiaDictionary(Of Integer, String)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Return provider.Document.ImplementMSOPpropertiesFromFileMultiple(documentIds, projectProfleId, actionType, comment)
        End Function


        ''' <summary>
        ''' Forwards the extension and start date filter to provider.Document; there is no return
        ''' value.
        ''' </summary>
        Public Shared Sub ReExtract(ByVal provider As Provider, ByVal extension As Integer, ByVal dateFrom As DateTime)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            provider.Document.ReExtract(extension, dateFrom)
        End Sub

        Public Shared Sub ReExtractById(ByVal provider As Provider, ByVal documentId As Integer)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            provider.Document.ReExtractById(documentId)
        End Sub

        ''' <summary>
        ''' A Nothing creationPath is replaced with String.Empty before forwarding, so
        ''' provider.Document never receives Nothing for it.
        ''' </summary>
        Public Shared Function CheckNameUsingCreationPath(ByVal provider As Provider, ByVal parentId As Integer, ByVal parentType As NodeType, ByVal candidateName As String, ByVal extension As String, ByVal creationPath As String) As Boolean
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            If creationPath Is Nothing Then
                creationPath = String.Empty
            End If

            Return provider.Document.CheckNameUsingCreationPath(parentId, parentType, candidateName, extension, creationPath)
        End Function

        ''' <summary>
        ''' Returns True without using provider when the path is empty or the parent is not a
        ''' folder, so a Nothing provider only fails when a folder path really has to be checked.
        ''' </summary>
        Public Shared Function CheckPictureFoldersInCreationPath(ByVal provider As Provider, ByVal parentId As Integer, ByVal parentType As NodeType, ByVal creationPath As String) As Boolean
            If creationPath Is Nothing Then
                creationPath = String.Empty
            End If

            If String.IsNullOrEmpty(creationPath) Then
                Return True
            ElseIf parentType <> NodeType.Folder Then
                Return True
            Else
                If provider Is Nothing Then
                    ' Here, and in the three count methods below, a missing provider raises
                    ' ArgumentException and not ArgumentNullException.
                    Throw New ArgumentException("provider")
                End If

                Return provider.Document.CheckPictureFoldersInCreationPath(parentId, parentType, creationPath)
            End If
        End Function

        Public Shared Function GetDocumentCountOfParent(ByVal provider As Provider, ByVal parentId As Integer, ByVal parentType As NodeType) As Integer
            If provider Is Nothing Then
                Throw New ArgumentException("provider")
            End If

            Return provider.Document.GetDocumentCountOfParent(parentId, parentType)
        End Function

        Public Shared Function GetDocumentCountByParent(ByVal provider As Provider, ByVal parentId As Integer, ByVal parentType As NodeType) As Integer
            If provider Is Nothing Then
                Throw New ArgumentException("provider")
            End If

            Return provider.Document.GetDocumentCountByParent(parentId, parentType)
        End Function

        ''' <summary>
        ''' parentIds is one string and is passed through without parsing.
        ''' </summary>
        Public Shared Function GetDocumentCountByParentIds(ByVal provider As Provider, ByVal parentIds As String, ByVal parentType As NodeType) As Integer
            If provider Is Nothing Then
                Throw New ArgumentException("provider")
            End If

            Return provider.Document.GetDocumentCountByParentIds(parentIds, parentType)
        End Function

        ''' <summary>
        ''' Needs both the current and the new type id for a single document and returns nothing;
        ''' the overload below takes many ids and returns a dictionary.
        ''' </summary>
        Public Shared Sub ChangeDocumentType(ByVal provider As Provider, ByVal currentTypeId As Integer, ByVal newTypeId As Integer, ByVal documentId As Integer, Optional ByVal callerSource As CallerSource = CallerSource.General)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            provider.Document.ChangeDocumentType(currentTypeId, newTypeId, documentId, callerSource)
        End Sub

        Public Shared Function ChangeDocumentType(ByVal provider As Provider, ByVal documentIds As String, ByVal newDocumentTypeId As Integer, Optional ByVal callerSource As CallerSource = CallerSource.General) As GartaNiaDictionary(Of Integer, String)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Return provider.Document.ChangeDocumentType(documentIds, newDocumentTypeId, callerSource)
        End Function

        Private ReadOnly Property ScriptBlockRegEx As Regex
            Get
                ' Lazily built and cached. Singleline lets "." cross line breaks, and the lazy
                ' ".*?" ends each block at its first closing tag, so two script blocks with text
                ' between them are removed separately.
                If _ScriptBlockRegEx Is Nothing Then
                    _ScriptBlockRegEx = New Regex("(<script(.*?)</script>)|(<style(.*?)</style>)|(<!--(.*?)-->)", RegexOptions.Compiled Or RegexOptions.IgnoreCase Or RegexOptions.Singleline)
                End If
                Return _ScriptBlockRegEx
            End Get
        End Property

        Private ReadOnly Property HtmlTagRegEx As Regex
            Get
                If _HtmlTagRegEx Is Nothing Then
                    ' Matches an opening or closing tag up to ">" or end of input, and also
                    ' "&nbsp;". The TagName group is what EvaluateHtmlTagMatchWithCarriageReturn
                    ' checks. For "&nbsp;" that group is empty.
                    _HtmlTagRegEx = New Regex("(</?(?<TagName>\w*).*?(>|$)|(&nbsp;))", RegexOptions.Compiled Or RegexOptions.IgnoreCase)
                End If
                Return _HtmlTagRegEx
            End Get
        End Property

        Private ReadOnly Property MultiplySpaceRegEx As Regex
            Get
                If _MultiplySpaceRegEx Is Nothing Then
                    ' Matches runs of two or more whitespace characters; a lone space or a single
                    ' line break is left alone.
                    _MultiplySpaceRegEx = New Regex("(\s{2,})", RegexOptions.Compiled Or RegexOptions.IgnoreCase)
                End If
                Return _MultiplySpaceRegEx
            End Get
        End Property

        Private ReadOnly Property StartEndSpaceRegEx As Regex
            Get
                If _StartEndSpaceRegEx Is Nothing Then
                    ' Without Multiline, ^ and $ anchor at the start and end of the whole text, so
                    ' this trims only the outer whitespace.
                    _StartEndSpaceRegEx = New Regex("(^(\s){1,}|(\s){1,}$)", RegexOptions.Compiled Or RegexOptions.IgnoreCase)
                End If
                Return _StartEndSpaceRegEx
            End Get
        End Property

        ''' <summary>
        ''' charsCountToGet = 0 means no limit; withNewLines chooses between line breaks and spaces
        ''' for block tags.
        ''' </summary>
        Public Function ExtractNativeDocumentVersionPlainText(ByVal charsCountToGet As Integer, ByVal withNewLines As Boolean) As String
            Dim result As String
            Try
                ' Reads the Text of the first comment returned for the active version; if loading
                ' or indexing fails, the Catch below returns an empty string.
                Dim commentText As String = WebComment.LoadByParentId(Me.Provider, ActiveVersion.Id, 191)(0).Text
                ' Blocks are replaced with a space, not removed, so words on either side stay
                ' apart.
                Dim plainText As String = ScriptBlockRegEx.Replace(commentText, " ")
                ' Before tags are stripped, the text is cut to three times the requested length to
                ' leave room for markup. With charsCountToGet = 100, at most 300 characters are
                ' processed. A tag cut in half at the end is still matched, because the tag
                ' pattern also stops at end of input.
                Dim lengthMultiplier As Integer = 3
                If withNewLines Then
                    ' Example, assuming "p" is in HtmlBlockElements: "<p>Hi</p><p>there</p>"
                    ' becomes CRLF "Hi" CRLF CRLF "there" CRLF. The whitespace steps then turn
                    ' this into "Hi", CRLF, "there".
                    plainText = HtmlTagRegEx.Replace(If(charsCountToGet = 0, plainText, plainText.Substring(0, If(plainText.Length > charsCountToGet * lengthMultiplier, charsCountToGet * lengthMultiplier, plainText.Length))), New MatchEvaluator(AddressOf EvaluateHtmlTagMatchWithCarriageReturn))
                Else
                    plainText = HtmlTagRegEx.Replace(If(charsCountToGet = 0, plainText, plainText.Substring(0, If(plainText.Length > charsCountToGet * lengthMultiplier, charsCountToGet * lengthMultiplier, plainText.Length))), New MatchEvaluator(AddressOf EvaluateHtmlTagMatch))
                End If
                ' Runs of two or more whitespace characters become a single space, or a single
                ' line break when line breaks are requested and the run holds one. These runs
                ' include those produced by the tag replacements.
                plainText = MultiplySpaceRegEx.Replace(plainText, Function(m As Match) If(withNewLines AndAlso m.Value.Contains(vbLf), vbCrLf, " "))
                plainText = StartEndSpaceRegEx.Replace(plainText, "")
                ' Entities are decoded only after tag stripping, so a decoded "&lt;" can never be
                ' taken for a tag. "&nbsp;" was already replaced by a space.
                plainText = WebUtility.HtmlDecode(plainText)
                If charsCountToGet <> 0 AndAlso plainText.Length > charsCountToGet Then
                    ' The result is exactly charsCountToGet characters including the ellipsis;
                    ' with 100 requested, 97 characters plus "..." are kept.
                    plainText = plainText.Substring(0, charsCountToGet - 3) & "..."
                End If
                result = plainText
            Catch ex As Exception
                result = ""
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Used when line breaks are not wanted: every tag and "&amp;nbsp;" becomes one space, and
        ''' later steps collapse repeated spaces.
        ''' </summary>
        Private Function EvaluateHtmlTagMatch(ByVal match As Match) As String
            Return " "
        End Function

        Private Function EvaluateHtmlTagMatchWithCarriageReturn(ByVal match As Match) As String
            Dim result As String
            ' The group holds the name without the slash, so "<div class='x'>" and "</div>" both
            ' give "div"; for "&nbsp;" it is empty.
            Dim tagName As String = match.Groups("TagName").Value
            ' Only names found in HtmlBlockElements give a line break; inline tags and "&nbsp;"
            ' give a space.
            If HtmlBlockElements.Contains(tagName) Then
                result = vbCrLf
            Else
                result = " "
            End If
            Return result
        End Function

    End Class

End Namespace
