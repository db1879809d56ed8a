Imports System.ComponentModel
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Enums

' 009 GartaNiaFundamentals: the web-service protocol that every client job goes through, and the
' object list the model hands around.
Public Class FundamentalsModelTests

    <Fact>
    Public Sub ParametersTravelAsRequestXml()
        Dim parameters As New WebService.Parameters()
        parameters.Add("Id", 42)
        parameters.Add("Flag", True)
        parameters.Add("Name", "a<b & ""c""")
        parameters.Add("Table", TableId.Document)
        parameters.Add("id", 43)
        Dim request As New WebService.Request(parameters.GetParmString())
        Assert.Equal(43, request.GetInteger("ID"))
        Assert.True(request.GetBoolean("flag"))
        Assert.Equal("a<b & ""c""", request.GetString("name"))
        Assert.Equal(CInt(TableId.Document), request.GetInteger("table"))
        Assert.False(request.Contains("missing"))
        Assert.Throws(Of ArgumentException)(Function() request.GetString("missing"))
        Assert.Equal("", New WebService.Parameters().GetParmString())
    End Sub

    <Fact>
    Public Sub ResponsePartsAreFoundByJobAndIndex()
        Dim response As New WebService.Response()
        response.AddResponsePart(Job.Security_Login, "first")
        response.AddResponsePart(Job.Security_Login, "second")
        Dim read As New WebService.Response(response.ToString())
        Assert.Equal("second", read.GetResponsePart(Job.Security_Login, 1))
        Assert.Equal("", read.GetResponsePart(Job.Security_Login, 2))
        Assert.Equal("", read.GetResponsePart(Job.Security_Logout))
    End Sub

    <Fact>
    Public Sub ServiceClientPostsTheJobAndReadsTheAnswer()
        Dim posted As Loopback.Request = Nothing
        Dim url = Loopback.Serve(1, Function(request)
                                        posted = request
                                        Return New Loopback.Reply With {.Body = Text.Encoding.UTF8.GetBytes("{""d"":""<response/>""}")}
                                    End Function)
        Dim client As New WebServiceClient.GartaNiaServiceClient(url & "/GartaNia")
        Dim answer = client.Execute("<header/>", Job.Security_Login, "<params/>", TimeSpan.FromSeconds(20))
        Assert.Equal("<response/>", answer)
        Assert.StartsWith("POST /GartaNia/Execute ", posted.Line)
        Dim body = Newtonsoft.Json.Linq.JObject.Parse(posted.Body)
        Assert.Equal(CInt(Job.Security_Login), CInt(body("job")))
        Assert.Equal("<params/>", CStr(body("request")))
    End Sub

    <Fact>
    Public Sub EverySettingNumberIsKnownOnce()
        Assert.True(GartaNia.Fundamentals.Enums.Convert.IsExistsEnumValue(GetType(Model.Setting.SettingEnum), 607))
        Assert.False(GartaNia.Fundamentals.Enums.Convert.IsExistsEnumValue(GetType(Model.Setting.SettingEnum), -12345))
        Assert.True(GartaNia.Fundamentals.Enums.Convert.IsExistsEnumValue(GetType(Model.Setting.SettingDropDownItemNew), CLng(Model.Setting.SettingDropDownItemNew.Yes)))
    End Sub

    ''' <summary>
    ''' A list setting's default carries the item type its reader casts to, and a sending time's
    ''' default is a zero span; neither has a value stored.
    ''' </summary>
    <Fact>
    Public Sub ListAndTimeSettingsGetTheirReadersDefaults()
        Dim columns = Model.Setting.Value.GetDefaultValue(Nothing, Model.Setting.SettingEnum.Explorer_ColumnLayoutFile)
        Assert.Equal(0, Assert.IsType(Of Model.Setting.GartaNiaObjectListValue(Of Model.Explorers.ExplorerView))(columns)(Model.Setting.TypeSetting.AdminSetting))
        Dim sendTime = Model.Setting.Value.GetDefaultValue(Nothing, Model.Setting.SettingEnum.NotificationService_SendTime)
        Assert.Equal(TimeSpan.Zero, Assert.IsType(Of Model.Setting.TimeSpanValue)(sendTime)(Model.Setting.TypeSetting.AdminSetting))
    End Sub

    ' The client's start (008 MyApplication) keeps a licence only when the licence check answers
    ' Correct, and takes the check's corrupt answer as InvalidKey: the check's own answers for a
    ' licence in its XML form (the concurrent-users module, not expired) and for a corrupt key.
    <Fact>
    Public Sub LicenceCheckAnswersInTheValuesTheClientStartCompares()
        Dim xml = "<installation><license name=""Test"" dataBase=""db"" dataBaseServerName=""127.0.0.1"" licenseExpire=""2099-12-31"">" &
                  "<modules><module id=""1"" count=""5"" isCountModule=""true"" /></modules></license></installation>"
        Dim errorText As String = ""
        Assert.Equal(Model.License.License.TypeCorrectLicenseKey.Correct, Model.License.License.IsCorrectLicenseKey(xml, errorText))
        Assert.Equal(Model.License.License.TypeCorrectLicenseKey.InvalidKey, Model.License.License.IsCorrectLicenseKey("License is corrupted", errorText))
    End Sub

    ' The Office add-in's attach buttons take their captions from the attachment types' labels
    ' (015 Engine.LoadLabelsFromGartaNia); a type without one throws.
    <Fact>
    Public Sub AttachmentTypesOfTheAddinButtonsHaveTheirLabels()
        Assert.Equal(Global.GartaNia.Fundamentals.Label.GetLabel("@General_Document"), EnumValueToLabel.EnumValueToString(AttachmentType.Document))
        Assert.Equal(Global.GartaNia.Fundamentals.Label.GetLabel("@General_DNOLink"), EnumValueToLabel.EnumValueToString(AttachmentType.DnoLink))
        Assert.Equal(Global.GartaNia.Fundamentals.Label.GetLabel("@General_URLToDocument"), EnumValueToLabel.EnumValueToString(AttachmentType.UrlToDocument))
    End Sub

    ' The alert list groups alerts by date and heads each group with its period's label.
    <Fact>
    Public Sub AlertDatesGroupUnderALabelledPeriod()
        Dim period = Global.GartaNia.Fundamentals.Functions.DateTime.DateToAlertListDatePeriod(Date.Now.AddYears(-2))
        Assert.Equal(Global.GartaNia.Fundamentals.Label.GetLabel("@General_Earlier"), EnumValueToLabel.EnumValueToString(period))
    End Sub

    ' A mail list's XML, as the web service sends it, carries the identity value there and back.
    <Fact>
    Public Sub MailListIdentityValueSurvivesItsXml()
        Dim provider = Model.Providers.WebService.Provider.Create(Model.Session.WebServiceSession.Create())
        Dim mailList = Model.MailList.DocumentMailList.Create(provider)
        mailList.IdentityValue = "0101701234"
        Dim written As New Xml.XmlDocument()
        written.LoadXml("<list />")
        Assert.Equal("0101701234", Model.MailList.DocumentMailList.FromXml(provider, mailList.ToXml(written.DocumentElement)).IdentityValue)
    End Sub

    ' A user's picture is cropped to a circle once: the crop is recorded on the copy, not on its
    ' source, and a resize of the cropped copy still counts as cropped.
    <Fact>
    Public Sub CircleCropIsRecordedOnTheCopyAndKeptByAResize()
        Using source As New Drawing.Bitmap(16, 16)
            Model.ImageTransformHistory.BitmapCopyTagAndAddNewAction(Nothing, Nothing, source, Model.TransformAction.ActionType.LoadThumbByRecordId)
            Using cropped = Model.Imaging.ImageCropToCircleByAntiAlias(Nothing, source, TableId.E_User_23)
                Assert.True(Model.ImageTransformHistory.IsAlreadyCroppedToCircle(Nothing, cropped))
                Assert.False(Model.ImageTransformHistory.IsAlreadyCroppedToCircle(Nothing, source))
                Using resized = Model.Imaging.FitImage(Nothing, cropped, New Drawing.Size(32, 32), Model.Imaging.ImageFitOptions.GrowAndShrink, Drawing.Color.White)
                    Assert.True(Model.ImageTransformHistory.IsAlreadyCroppedToCircle(Nothing, resized))
                End Using
            End Using
        End Using
    End Sub

    ' A permission table is read from its own element only, though its document holds other
    ' tables too.
    <Fact>
    Public Sub PermissionTableReadsItsOwnItems()
        Dim doc As New Xml.XmlDocument()
        Dim parent = doc.AppendChild(doc.CreateElement("tables"))
        Dim first As New Model.Permission.PermissionHashTable()
        first.Add(Enums.Function.SetupTemplates, True)
        Dim second As New Model.Permission.PermissionHashTable()
        second.Add(Enums.Function.SetupTemplates, False)
        second.Add(Enums.Function.ModuleLogViewer, True)
        first.ToXml(CType(parent, Xml.XmlElement))
        Dim read = Model.Permission.PermissionHashTable.FromXml(second.ToXml(CType(parent, Xml.XmlElement)))
        Assert.Equal(2, read.Count)
        Assert.False(read(Enums.Function.SetupTemplates))
    End Sub

    Public Class Item
        Public Property Id As Integer
        Public Property Name As String
    End Class

    <Fact>
    Public Sub ObjectListSortsByPropertyAndJoinsIds()
        Dim list As New Model.GartaNiaObjectList(Of Item)({New Item With {.Id = 3, .Name = "b"}, New Item With {.Id = 1, .Name = "c"}, New Item With {.Id = 2, .Name = "a"}})
        Assert.True(list.ContainsId(2))
        Assert.False(list.ContainsId(5))
        list.Sort("Name", ListSortDirection.Descending)
        Assert.Equal("1;3;2", list.GetIdsToString())
    End Sub

    ' Text bound for XML or the database loses only what XML cannot hold: an emoji (a surrogate
    ' pair) stays whole, and a bare file name gets no directory part.
    <Fact>
    Public Sub TextFunctionsKeepAnEmojiAndABareFileName()
        Dim text = "Budget " & Char.ConvertFromUtf32(&H1F600) & " 2026"
        Assert.Equal(text, Global.GartaNia.Fundamentals.Functions.String.RemoveIllegalXMLChars(text))
        Assert.Equal("notes.txt", Global.GartaNia.Fundamentals.Functions.String.CutLongPath("notes.txt"))
    End Sub

    ' Agenda merge data travels as XML: an item and its attachments keep their extensions.
    <Fact>
    Public Sub AgendaMergeItemAndItsAttachmentKeepTheirExtensionThroughXml()
        Dim item As New Model.Agenda.AgendaItemForMerge With {.Title = "Budget", .Extension = ".docx"}
        item.Attachments.Add(New Model.Agenda.AgendaAttachmentForMerge With {.Title = "Annex", .Extension = ".pdf"})
        Dim doc As New System.Xml.XmlDocument()
        Dim root = doc.CreateElement("items")
        doc.AppendChild(root)
        Dim read = Model.Agenda.AgendaItemForMerge.FromXml(item.ToXml(root))
        Assert.Equal(".docx", read.Extension)
        Assert.Equal(".pdf", read.Attachments(0).Extension)
    End Sub

    ' A merge grid whose result has no column headed "key" keeps every data column.
    <Fact>
    Public Sub QueryResultWithoutAKeyColumnKeepsAllColumns()
        Dim result = Model.DatabaseConnection.QueryResultItem.Create(Nothing)
        result.Values.Add(New List(Of String) From {"Name", "City"})
        result.Values.Add(New List(Of String) From {"A", "Oslo"})
        Dim grid = result.GetQueryResultItemWithoutKeyColumnAndHeaders()
        Assert.Equal({"A", "Oslo"}, grid.Values.Single())
    End Sub

    ' A report row read back from its XML keeps its file types, so it is reported as a file with
    ' its extensions and not as a folder.
    <Fact>
    Public Sub FileReportRowKeepsItsFileTypesFromXml()
        Dim doc As New Xml.XmlDocument()
        doc.LoadXml("<FileReportObject objectName=""Lease"" objectType=""Document"" fileType=""docx,pdf"" path=""Legal"" objectLastEdited=""2026-01-05 08:00:00Z"" objectLastEditedBy=""demo"" objectDescription="""" />")
        Dim row = Model.DocumentsAndFiles.FileReportObject.FromXml(Nothing, doc.DocumentElement)
        Assert.Equal("docx,pdf", row.FileType)
    End Sub

    ' An empty line between two lines of a formatted value stays a line of its own.
    <Fact>
    Public Sub FormattedTextKeepsEmptyLines()
        Dim pieces = Model.Merge.FormattedText.GetFormattedStringsList("<b>a" & vbCrLf & vbCrLf & "b</b>")
        Assert.Equal({"a", vbCrLf, vbCrLf, "b"}, pieces.Select(Function(p) p.Text))
    End Sub

    <Fact>
    Public Sub FieldKeepsItsFlagsInsideANamedElement()
        Dim provider = Model.Providers.WebService.Provider.Create(Model.Session.WebServiceSession.Create())
        Dim field As New Model.MetaForms.Field(provider, Enums.Designer.BaseFieldType.Text) With {.Name = "Amount", .Description = "Net amount", .UseInSearch = True}
        Dim document As New System.Xml.XmlDocument()
        document.AppendChild(document.CreateElement("item"))
        field.ToXml(document.DocumentElement, "metaField")
        Dim read = Model.MetaForms.Field.FromXml(provider, document.DocumentElement, "metaField")
        Assert.Equal("Net amount", read.Description)
        Assert.True(read.UseInSearch)
    End Sub

    ' A saved search filter's date field in the older layout, its dates as attributes and no
    ' searchFilterDate inside, loads with those dates.
    <Fact>
    Public Sub MetaFormsFilterReadsADateFieldOfTheOlderLayout()
        Dim provider = Model.Providers.WebService.Provider.Create(Model.Session.WebServiceSession.Create())
        Dim document As New System.Xml.XmlDocument()
        document.AppendChild(document.CreateElement("filter"))
        Dim element = New Model.MetaForms.Field(provider, Enums.Designer.BaseFieldType.ShortDateTime) With {.Name = "Due"}.ToXml(document.DocumentElement)
        element.SetAttribute("startDate", "2026-03-02T08:00:00Z")
        element.SetAttribute("endDate", "2026-03-09T08:00:00Z")
        element.SetAttribute("dateInterval", "-1")
        Dim read = Model.SearchFilter.SearchFilterMetaForms.FromXml(provider, document.DocumentElement)
        Dim period = Assert.IsType(Of Model.SearchFilter.SearchFilterDate)(read.FieldDictionary.Values.Single()).CustomTimePeriod
        Assert.Equal(New Date(2026, 3, 2, 8, 0, 0, DateTimeKind.Utc).ToLocalTime(), period.FixedDateFrom)
        Assert.Equal(New Date(2026, 3, 9, 8, 0, 0, DateTimeKind.Utc).ToLocalTime(), period.FixedDateTo)
    End Sub

    <Fact>
    Public Sub InvoiceApprovalNotificationReadsAsATaskWithItsCreatorName()
        Dim provider = Model.Providers.WebService.Provider.Create(Model.Session.WebServiceSession.Create())
        Dim sent = DirectCast(Model.Notification.Notification.Create(provider, Model.Notification.Notification.NotificationType.InvoiceApprovalNotification), Model.Notification.TaskNotification)
        sent.TaskTypeName = "Approve invoice"
        Dim document As New System.Xml.XmlDocument()
        document.AppendChild(document.CreateElement("notifications"))
        Dim element = sent.ToXml(document.DocumentElement)
        element.SetAttribute("createdBy_DisplayName", "Demo User")
        Dim read = Model.Notification.Notification.FromXml(provider, element)
        Assert.Equal("Approve invoice", Assert.IsType(Of Model.Notification.TaskNotification)(read).TaskTypeName)
        Assert.Equal("Demo User", read.CreatedBy_DisplayName)
    End Sub

    <Fact>
    Public Sub FileNodeStandsForItsRecordAndKeepsItsParentFile()
        Dim provider = Model.Providers.WebService.Provider.Create(Model.Session.WebServiceSession.Create())
        Dim record = Model.File.Create(provider)
        record.Id = 100
        record.ParentFileId = 10
        record.HasNotes = False
        Dim node = Model.Nodes.File.Create(record)
        Assert.Equal(100, node.Id)
        Assert.Equal(10, node.ConvertToFile().ParentFileId)
    End Sub

    ' The mail arguments' XML keeps the SMTP password and the OAuth2 secret out of plain sight and
    ' reads them back, from XML written so and from XML that holds them as they are.
    <Fact>
    Public Sub SmtpArgumentsXmlHoldsNoPlainPassword()
        Dim arguments As New Objects.SMTPArguments() With {.SMTPPassword = "Mail-Pass-7", .OAuth2_SecretId = "Client-Secret-9"}
        Dim xml = arguments.ToXmlString()
        Assert.DoesNotContain("Mail-Pass-7", xml)
        Assert.DoesNotContain("Client-Secret-9", xml)
        Dim read As New Objects.SMTPArguments()
        read.FromXmlString(xml)
        Assert.Equal("Mail-Pass-7", read.SMTPPassword)
        Assert.Equal("Client-Secret-9", read.OAuth2_SecretId)
        read.FromXmlString("<object><SMTPArguments sMTPPassword=""Old-Pass"" useSsl=""1"" potentialExceptionType=""0"" azureCloudInstance=""0"" oAuthExchangeWebServiceURL=""Old-Secret"" /></object>")
        Assert.Equal("Old-Pass", read.SMTPPassword)
        Assert.Equal("Old-Secret", read.OAuth2_SecretId)
    End Sub

    ' A document store's XML keeps its password out of plain sight and reads it back; a store
    ' without a password is written as before.
    <Fact>
    Public Sub DocumentStoreXmlHoldsNoPlainPassword()
        Dim store As New Objects.DocumentStore() With {.Id = 3, .UserName = "archive", .Password = "Store-Pass-5"}
        Dim xml = store.ToXmlString()
        Assert.DoesNotContain("Store-Pass-5", xml)
        Dim read As New Objects.DocumentStore()
        read.FromXmlString(xml)
        Assert.Equal("Store-Pass-5", read.Password)
        Dim withoutPassword As New Objects.DocumentStore() With {.Id = 4}
        Assert.Contains("password=""""", withoutPassword.ToXmlString())
        read.FromXmlString("<object><DocumentStore id=""5"" type=""0"" password=""Old-Pass"" /></object>")
        Assert.Equal("Old-Pass", read.Password)
    End Sub

    ' A shortcut list read from XML keeps what each document and file shortcut points to.
    <Fact>
    Public Sub ShortcutListReadsBackWhatEachShortcutPointsTo()
        Dim written As New Xml.XmlDocument()
        written.LoadXml("<shortCuts />")
        Dim document As New Objects.DocumentShortCut() With {.ShortCutId = 7, .NodeId = 2, .NodeType = NodeType.File, .TableId = TableId.Document, .RecordID = 101}
        document.ToXML(written.DocumentElement)
        Dim file As New Objects.FileShortCut() With {.ShortCutId = 8, .NodeId = 3, .TableId = TableId.File, .RecordID = 55}
        file.ToXML(written.DocumentElement)
        Dim read As New Objects.ShortCutList(written.DocumentElement)
        Assert.Equal({101, 55}, read.Select(Function(s) s.RecordID))
        Assert.Equal({7, 8}, read.Select(Function(s) s.ShortCutId))
    End Sub

    ' A text's active-version tag takes the document's active version, not its number.
    <Fact>
    Public Sub ActiveVersionTagTakesTheActiveVersion()
        Dim url = Loopback.Serve(1, Function(request) New Loopback.Reply With {.Body = Text.Encoding.UTF8.GetBytes("{""d"":""<list/>""}")})
        Dim previous = Global.GartaNia.ApplicationContext.CurrentWebServer
        Dim previousCustom = Global.GartaNia.ApplicationContext.CurrentCustomWebServer
        Global.GartaNia.ApplicationContext.CreateWebServerApplicationContext(url, url)
        Try
            Dim provider = Model.Providers.WebService.Provider.Create(Model.Session.WebServiceSession.Create())
            Dim document = Model.Document.Create(provider)
            document.Number = "D-17"
            document.ActiveVersion = Model.DocumentVersion.Create(provider)
            document.ActiveVersion.MajorVersion = 2
            document.ActiveVersion.MinorVersion = 1
            Assert.Equal("Version 2.1", Global.GartaNia.Fundamentals.Functions.CustomData.ReplaceTagsWithCustomDataValues(provider, "Version [DocumentActiveVersionNo]", document))
        Finally
            Global.GartaNia.ApplicationContext.CurrentWebServer = previous
            Global.GartaNia.ApplicationContext.CurrentCustomWebServer = previousCustom
        End Try
    End Sub

    ' A shipment's attachments travel in its XML and are read back.
    <Fact>
    Public Sub ShipmentAttachmentsSurviveItsXml()
        Dim provider = Model.Providers.WebService.Provider.Create(Model.Session.WebServiceSession.Create())
        Dim shipment As New Model.DigitalPost.Shipment(provider)
        shipment.Attachments.Add(New Model.DigitalPost.Attachment(provider) With {.Title = "Annex", .Extension = ".pdf"})
        Dim document As New System.Xml.XmlDocument()
        document.AppendChild(document.CreateElement("shipments"))
        Dim read = Model.DigitalPost.Shipment.FromXml(provider, shipment.ToXml(document.DocumentElement))
        Assert.Equal("Annex", Assert.Single(read.Attachments).Title)
    End Sub

    ' An HTML mail body whose closing tags sit on lines of their own takes the error block once.
    <Fact>
    Public Sub ErrorMessageGoesOnceIntoAnHtmlBody()
        Dim message = Model.Email.EmailMessage.Create(Model.Providers.WebService.Provider.Create(Model.Session.WebServiceSession.Create()))
        message.IsBodyHtml = True
        message.Body = "<html><body>Hi" & vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf
        message.AppendErrorMessage("Send failed")
        Assert.Equal("<html><body>Hi" & vbCrLf & "<div style='color:red'><br/>------------------------------<br/>Send failed</div></body>" & vbCrLf & "</html>" & vbCrLf, message.Body)
    End Sub

    ' The log keeps a logged exception's source as its number and reads it back by that number:
    ' the mail room import service and the workflow host each come back as themselves.
    <Fact>
    Public Sub LoggedSourcesReadBackAsThemselves()
        Dim sources = {Model.Log.ExceptionType.MailRoomImportService, Model.Log.ExceptionType.WFHost}
        Assert.Equal({"MailRoomImportService", "WFHost"}, sources.Select(Function(s) CType(CInt(s), Model.Log.ExceptionType).ToString()))
    End Sub

    ' A drop-down button saved with its child items loads with them.
    <Fact>
    Public Sub DropDownButtonKeepsItsChildItemsThroughItsXml()
        Dim provider = Model.Providers.WebService.Provider.Create(Model.Session.WebServiceSession.Create())
        Dim button = Model.Menu.ToolStripDropDownButton.Create(provider)
        Dim child = Model.Menu.ToolStripMenuItem.Create(provider)
        child.Text = "Open"
        button.Items = New Model.GartaNiaObjectList(Of Model.Menu.ToolStripMenuItem) From {child}
        Dim written As New Xml.XmlDocument()
        written.LoadXml("<toolStrip />")
        Dim read = Model.Menu.ToolStripItem.FromXml(provider, button.ToXml(written.DocumentElement))
        Assert.Equal("Open", Assert.IsType(Of Model.Menu.ToolStripDropDownButton)(read).Items.Single().Text)
    End Sub

    ' A document flow folder node from its factory shows the icon of its folder type.
    <Fact>
    Public Sub DocumentFlowFolderNodeShowsItsFolderTypesIcon()
        Dim provider = Model.Providers.WebService.Provider.Create(Model.Session.WebServiceSession.Create())
        Dim node As Object = Model.Nodes.DocumentFlowFolderNode.Create(provider)
        node.FolderType = Model.Notification.DocumentFlowFolder.FolderTypes.Completed
        Assert.Equal(Images.CompletedDocumentFlow, CType(node.Image, Images))
    End Sub

    ' An organizational function from its factory is saved and read back as an organizational one.
    <Fact>
    Public Sub OrganizationalFunctionReadsBackAsOrganizational()
        Dim provider = Model.Providers.WebService.Provider.Create(Model.Session.WebServiceSession.Create())
        Dim written As New Xml.XmlDocument()
        written.LoadXml("<functions />")
        Dim element = Model.Permission.OrganizationalFunction.Create(provider, Enums.Function.Document_View).ToXml(written.DocumentElement)
        Assert.IsType(Of Model.Permission.OrganizationalFunction)(Model.Permission.[Function].FromXml(provider, element))
    End Sub

    ' A property set saved with its contact group loads with that group and its values.
    <Fact>
    Public Sub OpenXmlPropertySetKeepsItsContactGroupThroughItsXml()
        Dim saved As New OpenXmlPropertySet With {.Contact = New OpenXmlContactProperties With {.CustomPropertyNames = {"Phone"}, .CustomPropertyValues = {"555"}}}
        Dim written As New Xml.XmlDocument()
        written.LoadXml(saved.ToXmlString())
        Dim read = OpenXmlPropertySet.FromXml(CType(written.DocumentElement.FirstChild, Xml.XmlElement))
        Assert.Equal({"555"}, read.Contact.CustomPropertyValues)
    End Sub

End Class
