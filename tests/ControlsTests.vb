Imports System.Windows.Forms

' UI libraries 023, 033, 038: each control or dialog on a form under Xvfb, driven as its callers do.
Public Class ControlsTests

    <Fact>
    Public Sub RtfEditorRoundTripsTextThroughHtml()
        Using form As New Form(), editor As New RtfHtmlTextEditor.RtfHtmlTextEditorControl With {.Dock = DockStyle.Fill}
            form.Controls.Add(editor)
            form.Show() : Application.DoEvents()
            editor.Rtf = "{\rtf1\ansi Hello {\b bold} world\par second line}"
            Dim html = editor.Html
            Assert.Contains("<b>bold</b>", html)
            editor.SimpleText = ""
            editor.Html = html
            Assert.StartsWith("Hello bold world" & vbLf & "second line", editor.SimpleText.Replace(vbCr, ""))
        End Using
    End Sub

    <Fact>
    Public Sub RtfEditorKeepsALongDocumentOfManyFormatChangesThroughHtml()
        Using form As New Form(), editor As New RtfHtmlTextEditor.RtfHtmlTextEditorControl With {.Dock = DockStyle.Fill}
            form.Controls.Add(editor)
            form.Show() : Application.DoEvents()
            editor.Rtf = "{\rtf1\ansi " & String.Concat(Enumerable.Repeat("{\b bold} plain ", 300)) & "end}"
            Dim html = editor.Html
            editor.SimpleText = ""
            editor.Html = html
            Assert.EndsWith("bold plain end", editor.SimpleText.TrimEnd())
        End Using
    End Sub

    <Fact>
    Public Sub RtfEditorKeepsBackslashesBracesAndAngleBracketsThroughHtml()
        Using form As New Form(), editor As New RtfHtmlTextEditor.RtfHtmlTextEditorControl With {.Dock = DockStyle.Fill}
            form.Controls.Add(editor)
            form.Show() : Application.DoEvents()
            editor.SimpleText = "Saved in C:\par\b {draft} when a <b> 1"
            Dim html = editor.Html
            editor.SimpleText = ""
            editor.Html = html
            Assert.StartsWith("Saved in C:\par\b {draft} when a <b> 1", editor.SimpleText)
        End Using
    End Sub

    <Fact>
    Public Sub QueryEditorColoursTagsAndCompletesThem()
        Using form As New Form(), editor As New HighlightTextEditor.QueryEditor With {.Dock = DockStyle.Fill, .TempFolderPath = IO.Path.Combine(IO.Path.GetTempPath(), "qe")}
            form.Controls.Add(editor)
            editor.CustomKeyList.Add("Amount") : editor.CustomKeyList.Add("Customer")
            editor.RefreshHighlighting()
            form.Show() : Application.DoEvents()
            editor.QueryText = "SELECT * FROM Orders WHERE Total > [Workflow.Amount]"
            Dim text As RichTextBox = editor.Controls.OfType(Of ICSharpCode.TextEditor.TextEditorControl)().First().ActiveTextAreaControl.TextArea
            ' A fixed-width font: the coloured (bold) runs stand where the plain ones leave off.
            Assert.Equal(TextRenderer.MeasureText("iiiii", text.Font).Width, TextRenderer.MeasureText("WHERE", text.Font).Width)
            text.Select(0, 6)
            Assert.Equal("Blue", text.SelectionColor.Name)
            text.Select(text.Text.IndexOf("[Workflow.Amount]"), 17)
            Assert.Equal("Maroon", text.SelectionColor.Name)
            editor.QueryText = "SELECT Cu" : editor.SetCursorPosition(9) : editor.DeterminePositions()
            editor.InsertTextInLastDeterminedPosition("[Workflow.Customer]")
            Assert.Equal("SELECT [Workflow.Customer]", editor.QueryText)
        End Using
    End Sub

    <Fact>
    Public Sub NumberFormatDialogTakesTheDecimalPlacesAndKeepsTheCurrencyPlace()
        Dim suffix = GartaNia.Fundamentals.Model.Designer.Double.TypeShowCurrencyCode.Suffix
        Using dialog As New GartaNia.PropertyGridEx.NumberEditorDialog(True, "#,###.00", True, "DKK", suffix)
            Dim timer As New Timer With {.Interval = 300}, boxWidth = 0
            AddHandler timer.Tick, Sub()
                                       timer.Stop()
                                       Dim decimals = CType(dialog.Controls.Find("DecimalPlacesNumericUpDown", True)(0), NumericUpDown)
                                       boxWidth = decimals.Width
                                       decimals.UpButton()
                                       CType(dialog.Controls.Find("OKButtonX", True)(0), Button).PerformClick()
                                   End Sub
            timer.Start()
            Assert.Equal(DialogResult.OK, dialog.ShowDialog())
            Assert.Equal(39, boxWidth)
            Assert.Equal("#,###.000", dialog.Pattern)
            Assert.Equal(suffix, dialog.WhereShowCurrencyCode)
        End Using
    End Sub

    <Fact>
    Public Sub SlideShowPlaysAtTheIntervalItWasGiven()
        Dim items As New List(Of GartaNia.Client.SlideShow.SlideShowItem)
        For Each colour In {Drawing.Color.Red, Drawing.Color.Green}
            Dim file = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".png")
            Using picture As New Drawing.Bitmap(64, 40)
                picture.Save(file, Drawing.Imaging.ImageFormat.Png)
            End Using
            items.Add(New GartaNia.Client.SlideShow.SlideShowItem(file, colour.Name))
        Next
        Using show As New GartaNia.Client.SlideShow.SlideShow With {.List = items, .TimerInterval = 1}
            Dim play = CType(show.Controls.Find("PlayButtonX", True)(0), Button)
            Dim timer As New Timer With {.Interval = 500}, ticks = 0, reached = -1
            AddHandler timer.Tick, Sub()
                                       ticks += 1
                                       If ticks = 1 Then play.PerformClick()
                                       If ticks = 6 Then reached = show.CurrentIndex : play.PerformClick() : timer.Stop() : show.Close()
                                   End Sub
            timer.Start()
            Application.Run(show)
            Assert.Equal(1, reached)
        End Using
    End Sub

    <Fact>
    Public Sub DebugFormListsTheTracesTheProviderSendsInDebugMode()
        Dim port = ServerStandIn.FreePort()
        Dim server = ServerStandIn.Start(port, ServerStandIn.CopyData())
        Dim url = "http://127.0.0.1:" & port
        GartaNia.ApplicationContext.CreateWebServerApplicationContext(url, url)
        Dim provider = GartaNia.Fundamentals.Model.Providers.WebService.Provider.Create(GartaNia.Fundamentals.Model.Session.WebServiceSession.Create())
        Try
            Using form As New WSDebugger.UserInterface.Forms.DebugForm()
                form.Show() : Application.DoEvents()
                GartaNia.Fundamentals.Model.Providers.WebService.Provider.DebugMessageProvider = New GartaNia.Client.ClientServices.MsmqDebugMessageProvider()
                GartaNia.Fundamentals.Model.Providers.WebService.Provider.DebugMode = True
                GartaNia.Fundamentals.Model.Users.User.LoadByPassword(provider, "demo", "demo", "")
                GartaNia.Fundamentals.Model.Users.User.LoadByPassword(provider, "second", "second", "")
                Dim list = CType(form.Controls.Find("MessageListBox", True)(0), ListView)
                Dim until = Now.AddSeconds(10)
                While list.Items.Count < 2 AndAlso Now < until
                    Application.DoEvents() : Threading.Thread.Sleep(50)
                End While
                Dim rows = list.Items.Cast(Of ListViewItem)().Select(Function(i) String.Join("|", i.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(s) s.Text))).ToList()
                Assert.Equal(2, rows.Count)
                Assert.All(rows, Sub(row) Assert.StartsWith("User_LoadByAccountAndDomainAndPassword|", row))
                Assert.Contains("second", rows(1))
            End Using
        Finally
            GartaNia.Fundamentals.Model.Providers.WebService.Provider.DebugMode = False
            GartaNia.Fundamentals.Model.Providers.WebService.Provider.DebugMessageProvider = Nothing
            server.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub MandatoryTextIsTrimmedAndChecked()
        Using form As New Form(), errors As New ErrorProvider()
            Dim box As New GartaNia.SharedControls.UserInterface.Controls.TextBoxTrim With {.IsMandatory = True, .ErrorProvider = errors, .UserFriendlyName = "Title"}
            box.ErrorProviderControl = box
            form.Controls.Add(box)
            box.Text = "  Offer  "
            Assert.True(GartaNia.SharedControls.UserInterface.Controls.TextBoxTrim.MandatoryValidatingTextBoxTrim(box))
            Assert.Equal("Offer", box.Text)
            box.Text = "   "
            Assert.False(GartaNia.SharedControls.UserInterface.Controls.TextBoxTrim.MandatoryValidatingTextBoxTrim(box))
            Assert.NotEqual("", errors.GetError(box))
        End Using
    End Sub

End Class
