Namespace Office2007merge
    ''' <summary>
    ''' The field-char lookups, the style helpers and the inserts of images, hyperlinks and whole
    ''' documents that the merge of a Word document calls, and the property parts of a Word package.
    ''' </summary>
    Partial Public Class DocxDocument

#Region "Field chars"

        ''' <summary>The first field char of the run, or Nothing.</summary>
        Private Function GetFieldChar(run As DocumentFormat.OpenXml.Wordprocessing.Run) As DocumentFormat.OpenXml.Wordprocessing.FieldChar
            If run Is Nothing Then Return Nothing
            Return run.Descendants(Of DocumentFormat.OpenXml.Wordprocessing.FieldChar)().FirstOrDefault()
        End Function

        ''' <summary>
        ''' The end char that closes the field opened by beginField. The field chars after it are
        ''' walked in document order, across paragraphs, and nested fields are skipped. Nothing when
        ''' the field is not closed.
        ''' </summary>
        Private Function GetEndField(beginField As DocumentFormat.OpenXml.Wordprocessing.FieldChar) As DocumentFormat.OpenXml.Wordprocessing.FieldChar
            If beginField Is Nothing Then Return Nothing
            Dim root As DocumentFormat.OpenXml.OpenXmlElement = beginField
            While root.Parent IsNot Nothing
                root = root.Parent
            End While
            Dim depth As Integer = 0
            Dim started As Boolean = False
            For Each fieldChar In root.Descendants(Of DocumentFormat.OpenXml.Wordprocessing.FieldChar)()
                If Not started Then
                    started = fieldChar Is beginField
                    Continue For
                End If
                If fieldChar.FieldCharType Is Nothing Then Continue For
                If fieldChar.FieldCharType.Value = DocumentFormat.OpenXml.Wordprocessing.FieldCharValues.Begin Then
                    depth += 1
                ElseIf fieldChar.FieldCharType.Value = DocumentFormat.OpenXml.Wordprocessing.FieldCharValues.End Then
                    If depth = 0 Then Return fieldChar
                    depth -= 1
                End If
            Next
            Return Nothing
        End Function

#End Region

#Region "Styles"

        Private Function AddStylesPartToPackage(wordDoc As DocumentFormat.OpenXml.Packaging.WordprocessingDocument) As DocumentFormat.OpenXml.Packaging.StyleDefinitionsPart
            Dim part = wordDoc.MainDocumentPart.AddNewPart(Of DocumentFormat.OpenXml.Packaging.StyleDefinitionsPart)()
            part.Styles = New DocumentFormat.OpenXml.Wordprocessing.Styles()
            part.Styles.Save()
            Return part
        End Function

        ''' <summary>Adds a character style (blue, single underline) for hyperlinks.</summary>
        Private Sub AddNewHyperlinkStyle(stylesPart As DocumentFormat.OpenXml.Packaging.StyleDefinitionsPart, styleId As String, styleName As String)
            If stylesPart.Styles Is Nothing Then
                stylesPart.Styles = New DocumentFormat.OpenXml.Wordprocessing.Styles()
            End If
            Dim style As New DocumentFormat.OpenXml.Wordprocessing.Style() With {
                .Type = DocumentFormat.OpenXml.Wordprocessing.StyleValues.Character,
                .StyleId = styleId,
                .CustomStyle = True}
            style.Append(New DocumentFormat.OpenXml.Wordprocessing.StyleName() With {.Val = styleName})
            style.Append(New DocumentFormat.OpenXml.Wordprocessing.StyleRunProperties(
                New DocumentFormat.OpenXml.Wordprocessing.Color() With {.Val = "0563C1"},
                New DocumentFormat.OpenXml.Wordprocessing.Underline() With {.Val = DocumentFormat.OpenXml.Wordprocessing.UnderlineValues.Single}))
            stylesPart.Styles.Append(style)
            stylesPart.Styles.Save()
        End Sub

        Private Function GetStyles(wordDoc As DocumentFormat.OpenXml.Packaging.WordprocessingDocument) As IEnumerable(Of DocumentFormat.OpenXml.Wordprocessing.Style)
            Dim part = wordDoc.MainDocumentPart.StyleDefinitionsPart
            If part Is Nothing OrElse part.Styles Is Nothing Then Return Enumerable.Empty(Of DocumentFormat.OpenXml.Wordprocessing.Style)()
            Return part.Styles.Elements(Of DocumentFormat.OpenXml.Wordprocessing.Style)()
        End Function

        Private Function IsStyleIdInDocument(wordDoc As DocumentFormat.OpenXml.Packaging.WordprocessingDocument, styleId As String) As Boolean
            Return GetStyles(wordDoc).Any(Function(s) s.StyleId IsNot Nothing AndAlso s.StyleId.Value = styleId)
        End Function

        ''' <summary>The id of the style with this name, or Nothing.</summary>
        Private Function GetStyleIdFromStyleName(wordDoc As DocumentFormat.OpenXml.Packaging.WordprocessingDocument, styleName As String) As String
            Dim style = GetStyles(wordDoc).FirstOrDefault(Function(s) s.StyleName IsNot Nothing AndAlso s.StyleName.Val IsNot Nothing AndAlso s.StyleName.Val.Value = styleName)
            If style Is Nothing OrElse style.StyleId Is Nothing Then Return Nothing
            Return style.StyleId.Value
        End Function

#End Region

#Region "Inserted values"

        ''' <summary>
        ''' The bytes a file value stands for: the file's content when the value is the path of an
        ''' existing file, else the value read as base64.
        ''' </summary>
        Private Shared Function GetValueBytes(newValue As String) As Byte()
            If String.IsNullOrEmpty(newValue) Then Return Nothing
            If System.IO.File.Exists(newValue) Then Return System.IO.File.ReadAllBytes(newValue)
            Try
                Return System.Convert.FromBase64String(newValue)
            Catch ex As FormatException
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Puts the PNG image the value names (path or base64) as an inline picture at its pixel
        ''' size (96 dpi) after lastRun. An empty or unreadable value inserts nothing.
        ''' </summary>
        Private Sub InsertPngImage(wordDoc As DocumentFormat.OpenXml.Packaging.WordprocessingDocument, newValue As String,
                                   insParagraph As DocumentFormat.OpenXml.Wordprocessing.Paragraph, endParagraph As DocumentFormat.OpenXml.Wordprocessing.Paragraph,
                                   endRun As DocumentFormat.OpenXml.Wordprocessing.Run, lastRun As DocumentFormat.OpenXml.Wordprocessing.Run,
                                   runProperties As DocumentFormat.OpenXml.Wordprocessing.RunProperties)
            Dim bytes = GetValueBytes(newValue)
            If bytes Is Nothing OrElse bytes.Length = 0 Then Exit Sub

            Dim widthPx, heightPx As Integer
            Using ms As New System.IO.MemoryStream(bytes)
                Using img = System.Drawing.Image.FromStream(ms)
                    widthPx = img.Width
                    heightPx = img.Height
                End Using
            End Using

            Dim imagePart = wordDoc.MainDocumentPart.AddImagePart(DocumentFormat.OpenXml.Packaging.ImagePartType.Png)
            Using ms As New System.IO.MemoryStream(bytes)
                imagePart.FeedData(ms)
            End Using
            Dim relId As String = wordDoc.MainDocumentPart.GetIdOfPart(imagePart)
            Dim cx As Long = CLng(widthPx) * 9525L
            Dim cy As Long = CLng(heightPx) * 9525L
            Dim picId As UInteger = CUInt(wordDoc.MainDocumentPart.Document.Descendants(Of DocumentFormat.OpenXml.Drawing.Wordprocessing.DocProperties)().Count() + 1)
            Dim picName As String = "Picture " & picId.ToString()

            Dim graphic As New DocumentFormat.OpenXml.Drawing.Graphic(
                New DocumentFormat.OpenXml.Drawing.GraphicData(
                    New DocumentFormat.OpenXml.Drawing.Pictures.Picture(
                        New DocumentFormat.OpenXml.Drawing.Pictures.NonVisualPictureProperties(
                            New DocumentFormat.OpenXml.Drawing.Pictures.NonVisualDrawingProperties() With {.Id = 0UI, .Name = picName & ".png"},
                            New DocumentFormat.OpenXml.Drawing.Pictures.NonVisualPictureDrawingProperties()),
                        New DocumentFormat.OpenXml.Drawing.Pictures.BlipFill(
                            New DocumentFormat.OpenXml.Drawing.Blip() With {.Embed = relId},
                            New DocumentFormat.OpenXml.Drawing.Stretch(New DocumentFormat.OpenXml.Drawing.FillRectangle())),
                        New DocumentFormat.OpenXml.Drawing.Pictures.ShapeProperties(
                            New DocumentFormat.OpenXml.Drawing.Transform2D(
                                New DocumentFormat.OpenXml.Drawing.Offset() With {.X = 0L, .Y = 0L},
                                New DocumentFormat.OpenXml.Drawing.Extents() With {.Cx = cx, .Cy = cy}),
                            New DocumentFormat.OpenXml.Drawing.PresetGeometry(New DocumentFormat.OpenXml.Drawing.AdjustValueList()) With {.Preset = DocumentFormat.OpenXml.Drawing.ShapeTypeValues.Rectangle}))
                ) With {.Uri = "http://schemas.openxmlformats.org/drawingml/2006/picture"})

            Dim inline As New DocumentFormat.OpenXml.Drawing.Wordprocessing.Inline(
                New DocumentFormat.OpenXml.Drawing.Wordprocessing.Extent() With {.Cx = cx, .Cy = cy},
                New DocumentFormat.OpenXml.Drawing.Wordprocessing.EffectExtent() With {.LeftEdge = 0L, .TopEdge = 0L, .RightEdge = 0L, .BottomEdge = 0L},
                New DocumentFormat.OpenXml.Drawing.Wordprocessing.DocProperties() With {.Id = picId, .Name = picName},
                New DocumentFormat.OpenXml.Drawing.Wordprocessing.NonVisualGraphicFrameDrawingProperties(New DocumentFormat.OpenXml.Drawing.GraphicFrameLocks() With {.NoChangeAspect = True}),
                graphic) With {.DistanceFromTop = 0UI, .DistanceFromBottom = 0UI, .DistanceFromLeft = 0UI, .DistanceFromRight = 0UI}

            Dim imageRun As New DocumentFormat.OpenXml.Wordprocessing.Run()
            If runProperties IsNot Nothing Then
                imageRun.AppendChild(CType(runProperties.Clone(), DocumentFormat.OpenXml.Wordprocessing.RunProperties))
            End If
            imageRun.AppendChild(New DocumentFormat.OpenXml.Wordprocessing.Drawing(inline))
            insParagraph.InsertAfter(imageRun, lastRun)
        End Sub

        ''' <summary>
        ''' The hyperlinks a value holds: Hyperlink elements as Hyperlink.ToXml writes them (any
        ''' element with a url attribute, under one root), or else the value itself as one link.
        ''' </summary>
        Private Shared Function ParseHyperlinks(newValue As String) As List(Of GartaNia.Fundamentals.Model.Merge.Hyperlink)
            Dim links As New List(Of GartaNia.Fundamentals.Model.Merge.Hyperlink)
            If String.IsNullOrEmpty(newValue) Then Return links
            If newValue.TrimStart().StartsWith("<") Then
                Try
                    Dim doc As New System.Xml.XmlDocument()
                    doc.XmlResolver = Nothing
                    doc.LoadXml(newValue)
                    For Each el As System.Xml.XmlElement In doc.SelectNodes("//*[@url]")
                        links.Add(GartaNia.Fundamentals.Model.Merge.Hyperlink.FromXml(el))
                    Next
                    Return links
                Catch ex As System.Xml.XmlException
                End Try
            End If
            links.Add(New GartaNia.Fundamentals.Model.Merge.Hyperlink() With {.HyperlinkText = newValue, .Url = newValue})
            Return links
        End Function

        ''' <summary>
        ''' Puts the value's hyperlinks, one per line, after lastRun in the Hyperlink character
        ''' style (created when the document has none), between the field's text before and after.
        ''' </summary>
        Private Sub InsertHyperlinks(wordDoc As DocumentFormat.OpenXml.Packaging.WordprocessingDocument, mergeField As FieldsParser.CodeField, newValue As String,
                                     insParagraph As DocumentFormat.OpenXml.Wordprocessing.Paragraph, endParagraph As DocumentFormat.OpenXml.Wordprocessing.Paragraph,
                                     endRun As DocumentFormat.OpenXml.Wordprocessing.Run, lastRun As DocumentFormat.OpenXml.Wordprocessing.Run,
                                     runProperties As DocumentFormat.OpenXml.Wordprocessing.RunProperties)
            Dim links = ParseHyperlinks(newValue)
            If links.Count = 0 Then Exit Sub

            Dim hyperlinkStyleId As String = "Hyperlink"
            CheckCreateHyperlinkStyle(wordDoc, hyperlinkStyleId)

            Dim items As New List(Of DocumentFormat.OpenXml.OpenXmlElement)
            If mergeField IsNot Nothing AndAlso Not String.IsNullOrEmpty(mergeField.TextBefore) Then
                items.Add(NewTextRun(mergeField.TextBefore, runProperties))
            End If
            For i As Integer = 0 To links.Count - 1
                If i > 0 Then items.Add(New DocumentFormat.OpenXml.Wordprocessing.Run(New DocumentFormat.OpenXml.Wordprocessing.Break()))
                Dim link = CreateHyperlink(links(i), insParagraph.Ancestors(Of DocumentFormat.OpenXml.OpenXmlPartRootElement)().First().OpenXmlPart)
                Dim linkRun = link.GetFirstChild(Of DocumentFormat.OpenXml.Wordprocessing.Run)()
                Dim rp = If(runProperties IsNot Nothing, CType(runProperties.Clone(), DocumentFormat.OpenXml.Wordprocessing.RunProperties), New DocumentFormat.OpenXml.Wordprocessing.RunProperties())
                rp.RunStyle = New DocumentFormat.OpenXml.Wordprocessing.RunStyle() With {.Val = hyperlinkStyleId}
                linkRun.PrependChild(rp)
                items.Add(link)
            Next
            If mergeField IsNot Nothing AndAlso Not String.IsNullOrEmpty(mergeField.TextAfter) Then
                items.Add(NewTextRun(mergeField.TextAfter, runProperties))
            End If

            Dim anchor As DocumentFormat.OpenXml.OpenXmlElement = lastRun
            For Each item In items
                insParagraph.InsertAfter(item, anchor)
                anchor = item
            Next
        End Sub

        Private Shared Function NewTextRun(text As String, runProperties As DocumentFormat.OpenXml.Wordprocessing.RunProperties) As DocumentFormat.OpenXml.Wordprocessing.Run
            Dim r As New DocumentFormat.OpenXml.Wordprocessing.Run()
            If runProperties IsNot Nothing Then r.AppendChild(CType(runProperties.Clone(), DocumentFormat.OpenXml.Wordprocessing.RunProperties))
            r.AppendChild(New DocumentFormat.OpenXml.Wordprocessing.Text(text) With {.Space = DocumentFormat.OpenXml.SpaceProcessingModeValues.Preserve})
            Return r
        End Function

        ''' <summary>
        ''' Puts the Word document the value names (path or base64) into the merged document as an
        ''' altChunk after the field's paragraph. The chunk goes into the part being merged: the
        ''' header or footer part on those passes, else the main document part.
        ''' </summary>
        Private Sub InsertDocxDocument(wordDoc As DocumentFormat.OpenXml.Packaging.WordprocessingDocument, newValue As String,
                                       insParagraph As DocumentFormat.OpenXml.Wordprocessing.Paragraph, endParagraph As DocumentFormat.OpenXml.Wordprocessing.Paragraph,
                                       endRun As DocumentFormat.OpenXml.Wordprocessing.Run, lastRun As DocumentFormat.OpenXml.Wordprocessing.Run,
                                       runProperties As DocumentFormat.OpenXml.Wordprocessing.RunProperties, mergeDetailes As MergeDetailes)
            Dim bytes = GetValueBytes(newValue)
            If bytes Is Nothing OrElse bytes.Length = 0 Then Exit Sub

            Dim chunk As DocumentFormat.OpenXml.Packaging.AlternativeFormatImportPart
            Dim relId As String
            If mergeDetailes IsNot Nothing AndAlso mergeDetailes.IsMergingHeaderPart AndAlso mergeDetailes.HeaderPart IsNot Nothing Then
                chunk = mergeDetailes.HeaderPart.AddAlternativeFormatImportPart(DocumentFormat.OpenXml.Packaging.AlternativeFormatImportPartType.WordprocessingML)
                relId = mergeDetailes.HeaderPart.GetIdOfPart(chunk)
            ElseIf mergeDetailes IsNot Nothing AndAlso mergeDetailes.IsMergingFooterPart AndAlso mergeDetailes.FooterPart IsNot Nothing Then
                chunk = mergeDetailes.FooterPart.AddAlternativeFormatImportPart(DocumentFormat.OpenXml.Packaging.AlternativeFormatImportPartType.WordprocessingML)
                relId = mergeDetailes.FooterPart.GetIdOfPart(chunk)
            Else
                chunk = wordDoc.MainDocumentPart.AddAlternativeFormatImportPart(DocumentFormat.OpenXml.Packaging.AlternativeFormatImportPartType.WordprocessingML)
                relId = wordDoc.MainDocumentPart.GetIdOfPart(chunk)
            End If
            Using ms As New System.IO.MemoryStream(bytes)
                chunk.FeedData(ms)
            End Using
            insParagraph.InsertAfterSelf(New DocumentFormat.OpenXml.Wordprocessing.AltChunk() With {.Id = relId})
        End Sub

#End Region

#Region "Package properties"

        Protected Overrides Function GetCustomProperties(openXmlDocument As DocumentFormat.OpenXml.Packaging.OpenXmlPackage) As DocumentFormat.OpenXml.Packaging.CustomFilePropertiesPart
            Dim wordDoc As DocumentFormat.OpenXml.Packaging.WordprocessingDocument = DirectCast(openXmlDocument, DocumentFormat.OpenXml.Packaging.WordprocessingDocument)
            ' The part is created when missing, so callers always get one.
            If wordDoc.CustomFilePropertiesPart Is Nothing Then
                wordDoc.AddCustomFilePropertiesPart()
            End If
            Return wordDoc.CustomFilePropertiesPart
        End Function

        Protected Overrides Function GetPackageProperties(openXmlDocument As DocumentFormat.OpenXml.Packaging.OpenXmlPackage) As DocumentFormat.OpenXml.Packaging.IPackageProperties
            Return DirectCast(openXmlDocument, DocumentFormat.OpenXml.Packaging.WordprocessingDocument).PackageProperties
        End Function

        ''' <summary>Nothing when the file has no extended properties part.</summary>
        Protected Overrides Function GetExtendedFileProperties(openXmlDocument As DocumentFormat.OpenXml.Packaging.OpenXmlPackage) As DocumentFormat.OpenXml.Packaging.ExtendedFilePropertiesPart
            Return DirectCast(openXmlDocument, DocumentFormat.OpenXml.Packaging.WordprocessingDocument).ExtendedFilePropertiesPart
        End Function

#End Region

    End Class
End Namespace
