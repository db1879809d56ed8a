' The example that plays Outlook's (or Word's) part for the GartaNia add-in (the host programs
' themselves are not rebuilt; this is their plain stand-in). Like the add-in framework when Outlook
' loads the add-in, it makes the AddinModule and connects it to the Outlook stand-in's Application,
' loads its ribbons, then makes an e-mail, selects and opens it, asks the ribbon buttons for their
' properties (which raises PropertyChanging), clicks the buttons named on the command line (by caption
' or id), sends an e-mail and shuts the add-in down, printing what the add-in did at each step. The
' e-mail carries an attachment (Offer.pdf); with --reply-to-file id it answers a mail sent from that
' GartaNia file, so its body ends with the file's tag as GartaNia writes it (where the add-in's save
' wizard files it). With
' --word it plays Word instead: a new document, the ribbon, the clicks and the task panes the add-in
' has Word show. Messages the add-in posts to itself are handed on between the steps.
'
' The add-in's modal forms are answered by Dialogs (a person's answers; the login form with the
' account and password of --login).
'
'   xvfb-run -a mono AddinHost.exe [--word|--excel [--open file] [--read file]] [--login account password] [--reply-to-file id] [--no-attachment] [--appointment] [--pick name] ["Save in GartaNia" ...]
Module Program

    Private ReadOnly ExplorerRibbonId As String = "Microsoft.Outlook.Explorer"
    Private ReadOnly ReadMailRibbonId As String = "Microsoft.Outlook.Mail.Read"
    Private ReadOnly AppointmentRibbonId As String = "Microsoft.Outlook.Appointment"

    Function Main(ByVal args As String()) As Integer
        Dim login As Integer = Array.IndexOf(args, "--login")
        If login >= 0 AndAlso login + 2 < args.Length Then
            Dialogs.Start(args(login + 1), args(login + 2))
            args = args.Take(login).Concat(args.Skip(login + 3)).ToArray()
        Else
            Dialogs.Start(Nothing, Nothing)
        End If
        Dim pick As Integer = Array.IndexOf(args, "--pick")
        If pick >= 0 AndAlso pick + 1 < args.Length Then
            Dialogs.Pick = args(pick + 1)
            args = args.Take(pick).Concat(args.Skip(pick + 2)).ToArray()
        End If
        If args.Length > 0 AndAlso (args(0) = "--word" OrElse args(0) = "--excel") Then Return RunWord(args.Skip(1).ToArray(), args(0) = "--excel")
        Dim replyTo As Integer = Array.IndexOf(args, "--reply-to-file")
        Dim caseFileId As Integer = 0
        If replyTo >= 0 AndAlso replyTo + 1 < args.Length Then
            caseFileId = CInt(args(replyTo + 1))
            args = args.Take(replyTo).Concat(args.Skip(replyTo + 2)).ToArray()
        End If
        ' --no-attachment: the e-mail carries none; --appointment: the clicks go to an appointment opened after it.
        Dim withAttachment As Boolean = Not args.Contains("--no-attachment")
        Dim withAppointment As Boolean = args.Contains("--appointment")
        args = args.Where(Function(a) a <> "--no-attachment" AndAlso a <> "--appointment").ToArray()
        Dim outlookApp As New Outlook.ApplicationClass()

        ' The framework makes the module when Outlook loads the add-in by its ProgId.
        Dim addin As New GartaNia.Client.OutlookComAddIn.AddinModule()
        Console.WriteLine("Add-in: " & addin.AddinName & " (" & addin.Description & ")")

        addin.Connect(outlookApp, ADXOfficeHostApp.ohaOutlook)
        Console.WriteLine("AddinInitialize raised; host type " & addin.HostType.ToString())
        Pump(addin)
        PrintState(addin)

        Dim ribbonXml As String = addin.LoadRibbon(ExplorerRibbonId)
        Console.WriteLine("Ribbon " & ExplorerRibbonId & ": " & If(ribbonXml Is Nothing, 0, ribbonXml.Length) & " characters of ribbon XML")
        Pump(addin)

        Dim outlookEvents As ADXOutlookAppEvents = FindComponents(Of ADXOutlookAppEvents)(addin).FirstOrDefault()

        ' An e-mail in the inbox, selected in the explorer.
        Dim mail As Outlook.MailItem = CType(outlookApp.CreateItem(Outlook.OlItemType.olMailItem), Outlook.MailItem)
        mail.Subject = "Offer for case 2024-117"
        mail.To = "case.worker@example.org"
        mail.Body = "Please file the attached offer under the case."
        If caseFileId > 0 Then mail.Body &= vbCrLf & GartaNia.Fundamentals.Model.Email.Email.CreateParentTag(caseFileId, GartaNia.Fundamentals.Enums.NodeType.File)
        Dim attachmentFolder As String = IO.Path.Combine(IO.Path.GetTempPath(), "addinhost-" & Process.GetCurrentProcess().Id)
        IO.Directory.CreateDirectory(attachmentFolder)
        Dim offer As String = IO.Path.Combine(attachmentFolder, "Offer.pdf")
        IO.File.WriteAllBytes(offer, Enumerable.Range(0, 300).Select(Function(i) CByte(i Mod 256)).ToArray())
        If withAttachment Then mail.Attachments.Add(offer)
        mail.Save()
        Dim explorer As Outlook.Explorer = outlookApp.ActiveExplorer()
        explorer.Selection.Add(mail)
        If outlookEvents IsNot Nothing Then outlookEvents.RaiseExplorerSelectionChange(explorer)
        Console.WriteLine("E-mail """ & mail.Subject & """ (" & If(withAttachment, "attachment Offer.pdf", "no attachment") & If(caseFileId > 0, ", a reply to file " & caseFileId, "") & ") selected in the explorer")
        Pump(addin)
        PrintButtons(addin, explorer)

        ' The same e-mail opened in an inspector.
        mail.Display()
        Dim inspector As Outlook.Inspector = outlookApp.ActiveInspector()
        If outlookEvents IsNot Nothing Then outlookEvents.RaiseInspectorActivate(inspector, "Inbox")
        addin.LoadRibbon(ReadMailRibbonId)
        Console.WriteLine("E-mail opened in an inspector")
        Pump(addin)
        PrintButtons(addin, inspector)
        Dim item As Outlook.OutlookItemBase = mail
        If withAppointment Then
            ' An appointment opened in an inspector of its own, where the clicks go.
            Dim appointment As Outlook.AppointmentItem = CType(outlookApp.CreateItem(Outlook.OlItemType.olAppointmentItem), Outlook.AppointmentItem)
            appointment.Subject = "Viewing of the office lease"
            appointment.Body = "The viewing of the head-office floor."
            appointment.Display()
            inspector = outlookApp.ActiveInspector()
            If outlookEvents IsNot Nothing Then outlookEvents.RaiseInspectorActivate(inspector, "Calendar")
            addin.LoadRibbon(AppointmentRibbonId)
            Console.WriteLine("Appointment """ & appointment.Subject & """ opened in an inspector")
            Pump(addin)
            PrintButtons(addin, inspector)
            item = appointment
        End If

        ' The buttons named on the command line, clicked in the inspector (else in the explorer).
        For Each name As String In args
            ' Several ribbons may hold a button of that caption; the first one shown enabled is clicked.
            Dim buttons As List(Of ADXRibbonButton) = FindComponents(Of ADXRibbonButton)(addin).Where(Function(b) b.Caption = name OrElse b.Id = name).ToList()
            OpenMenusHolding(addin, buttons, inspector)
            Dim clicked As Boolean = buttons.Any(Function(b) b.PerformClick(inspector) OrElse b.PerformClick(explorer))
            Console.WriteLine("Click """ & name & """: " & If(buttons.Count = 0, "no such button", If(clicked, "OnClick raised", "the button is hidden or disabled")))
            Pump(addin)
            Console.WriteLine(If(item Is mail, "E-mail " & If(mail.Sent, "sent", "not sent"), "Appointment") & ", attachments: " & String.Join(", ", item.Attachments.Cast(Of Outlook.Attachment)().Select(Function(a) a.FileName & " (" & a.Size & " bytes)")) &
                              "; its text ends: " & If(String.IsNullOrEmpty(item.HTMLBody), item.Body, item.HTMLBody).Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries).LastOrDefault())
            PrintButtons(addin, inspector)
        Next

        ' The forms the add-in shows in Outlook's windows.
        For Each manager As AddinExpress.OL.ADXOlFormsManager In FindComponents(Of AddinExpress.OL.ADXOlFormsManager)(addin)
            For Each formItem As AddinExpress.OL.ADXOlFormsCollectionItem In manager.Items
                Dim form As AddinExpress.OL.ADXOlForm = formItem.GetCurrentForm()
                Console.WriteLine("Outlook form " & formItem.FormClassName & ": " & If(form IsNot Nothing AndAlso form.Visible, "shown", "not shown"))
            Next
        Next

        ' A new e-mail sent.
        Dim reply As Outlook.MailItem = CType(outlookApp.CreateItem(Outlook.OlItemType.olMailItem), Outlook.MailItem)
        reply.Subject = "RE: " & mail.Subject
        reply.To = "customer@example.org"
        If outlookEvents IsNot Nothing Then outlookEvents.RaiseItemSend(reply)
        reply.Send()
        Console.WriteLine("E-mail """ & reply.Subject & """ sent")
        Pump(addin)

        addin.Disconnect()
        Console.WriteLine("AddinBeginShutdown raised")
        If outlookEvents IsNot Nothing Then outlookEvents.RaiseQuit()
        Console.WriteLine("Outlook quit")
        Try
            IO.Directory.Delete(attachmentFolder, True)
        Catch ex As IO.IOException
        End Try
        Return 0
    End Function

    ''' <summary>Word (or Excel): a new document, the add-in's ribbon and the buttons named in args clicked, then the task panes shown.</summary>
    Private Function RunWord(ByVal args As String(), Optional ByVal excel As Boolean = False) As Integer
        Dim wordApp As Word.ApplicationClass = Nothing
        Dim excelApp As Excel.ApplicationClass = Nothing
        ' --open file: the document opened from that file (e.g. one checked out from GartaNia), else a new one.
        ' --read file: a document opened read-only once the add-in runs (as GartaNia opens one to read).
        Dim read As Integer = Array.IndexOf(args, "--read")
        Dim readFile As String = If(read >= 0 AndAlso read + 1 < args.Length, args(read + 1), Nothing)
        If readFile IsNot Nothing Then args = args.Take(read).Concat(args.Skip(read + 2)).ToArray()
        Dim open As Integer = Array.IndexOf(args, "--open")
        Dim file As String = If(open >= 0 AndAlso open + 1 < args.Length, args(open + 1), Nothing)
        Dim document As Object
        If excel Then
            excelApp = New Excel.ApplicationClass()
            document = If(file Is Nothing, excelApp.Workbooks.Add(), excelApp.Workbooks.Open(file))
        Else
            wordApp = New Word.ApplicationClass()
            document = If(file Is Nothing, wordApp.Documents.Add(), wordApp.Documents.Open(CObj(file)))
        End If
        If file IsNot Nothing Then
            args = args.Take(open).Concat(args.Skip(open + 2)).ToArray()
            Console.WriteLine("Document " & file & " opened")
        End If
        Dim addin As New GartaNia.Client.OutlookComAddIn.AddinModule()
        Console.WriteLine("Add-in: " & addin.AddinName & " (" & addin.Description & ")")
        If excel Then addin.Connect(excelApp, ADXOfficeHostApp.ohaExcel) Else addin.Connect(wordApp, ADXOfficeHostApp.ohaWord)
        ' Word's closing documents reach the add-in as its Word events' DocumentBeforeClose.
        Dim wordEvents As ADXWordAppEvents = FindComponents(Of ADXWordAppEvents)(addin).FirstOrDefault()
        If wordApp IsNot Nothing AndAlso wordEvents IsNot Nothing Then AddHandler wordApp.DocumentBeforeClose, Sub(doc As Word.Document, ByRef cancel As Boolean) wordEvents.RaiseDocumentBeforeClose(doc)
        Console.WriteLine("AddinInitialize raised; host type " & addin.HostType.ToString())
        Pump(addin)
        PrintState(addin)
        If readFile IsNot Nothing Then
            Dim readOnlyOpen As Object = True
            document = If(excel, CObj(excelApp.Workbooks.Open(readFile, , readOnlyOpen)), wordApp.Documents.Open(CObj(readFile), , readOnlyOpen))
            Console.WriteLine("Document " & readFile & " opened read-only")
        End If
        Dim ribbonId As String = If(excel, "Microsoft.Excel.Workbook", "Microsoft.Word.Document")
        Dim ribbonXml As String = addin.LoadRibbon(ribbonId)
        Console.WriteLine("Ribbon " & ribbonId & ": " & If(ribbonXml Is Nothing, 0, ribbonXml.Length) & " characters of ribbon XML")
        Pump(addin)
        PrintButtons(addin, document)
        For Each name As String In args
            Dim buttons As List(Of ADXRibbonButton) = FindComponents(Of ADXRibbonButton)(addin).Where(Function(b) b.Caption = name OrElse b.Id = name).ToList()
            OpenMenusHolding(addin, buttons, document)
            Dim clicked As Boolean = buttons.Any(Function(b) b.PerformClick(document))
            Console.WriteLine("Click """ & name & """: " & If(buttons.Count = 0, "no such button", If(clicked, "OnClick raised", "the button is hidden or disabled")))
            Pump(addin)
            If excel Then Console.WriteLine("Workbooks open in Excel: " & excelApp.Workbooks.Count) Else Console.WriteLine("Documents open in Word: " & wordApp.Documents.Count)
            PrintButtons(addin, document)
        Next
        For Each manager As AddinExpress.WD.ADXWordTaskPanesManager In FindComponents(Of AddinExpress.WD.ADXWordTaskPanesManager)(addin)
            For Each item As AddinExpress.WD.ADXWordTaskPanesCollectionItem In manager.Items
                Console.WriteLine("Task pane " & item.TaskPaneClassName & ": " & If(item.CurrentTaskPaneInstance Is Nothing, "not shown", "shown"))
            Next
        Next
        addin.Disconnect()
        Console.WriteLine("AddinBeginShutdown raised")
        Return 0
    End Function

    ''' <summary>A button in a dynamic menu is clicked once the menu is open: the menus holding the controls are opened (OnCreate) first, outer menus before the menus they hold.</summary>
    Private Sub OpenMenusHolding(ByVal addin As ADXAddinModule, ByVal controls As IEnumerable(Of RibbonControlBase), ByVal window As Object)
        Dim menus As List(Of ADXRibbonMenu) = FindComponents(Of ADXRibbonMenu)(addin).Where(Function(m) m.Controls.Any(Function(c) controls.Contains(c))).ToList()
        If menus.Count > 0 Then OpenMenusHolding(addin, menus, window)
        For Each menu As ADXRibbonMenu In menus
            menu.PerformCreate(window)
        Next
    End Sub

    ''' <summary>The add-in's load error, as its error button reports it (none when it loaded).</summary>
    Private Sub PrintState(ByVal addin As GartaNia.Client.OutlookComAddIn.AddinModule)
        Dim loadError As Exception = addin.InteropInstance.[Error]
        Console.WriteLine("Add-in load error: " & If(loadError Is Nothing, "none", loadError.Message))
    End Sub

    ''' <summary>The module's components of one kind, as the designer put them in its container.</summary>
    Private Function FindComponents(Of T)(ByVal addin As ADXAddinModule) As List(Of T)
        Dim found As New List(Of T)
        Dim container As IContainer = addin.GetContainer()
        If container IsNot Nothing Then
            found.AddRange(container.Components.OfType(Of T)())
        End If
        Return found
    End Function

    ''' <summary>Hands on the messages the add-in posted, letting its forms and timers run a moment.</summary>
    Private Sub Pump(ByVal addin As ADXAddinModule)
        ' While the add-in's connection check runs (it may wait for its login form), up to a minute.
        Dim deadline As Date = Date.Now.AddMinutes(1)
        Dim round As Integer = 0
        Do
            System.Windows.Forms.Application.DoEvents()
            Dim count As Integer = addin.DispatchMessages()
            If count > 0 Then Console.WriteLine("  " & count & " message(s) handed to OnSendMessage")
            Threading.Thread.Sleep(50)
            round += 1
        Loop While round < 10 OrElse (GartaNia.Client.OutlookComAddIn.Engine.ConnectionCheckInProgress AndAlso Date.Now < deadline)
    End Sub

    ''' <summary>Asks every button and menu for Visible, Enabled and Caption in the window, as the ribbon does.</summary>
    Private Sub PrintButtons(ByVal addin As ADXAddinModule, ByVal window As Object)
        For Each control As RibbonCommandControlBase In FindComponents(Of RibbonCommandControlBase)(addin)
            Dim visible As Object = control.QueryProperty(ADXRibbonControlPropertyType.Visible, window)
            If visible Is Nothing OrElse Not CBool(visible) Then Continue For
            Dim enabled As Object = control.QueryProperty(ADXRibbonControlPropertyType.Enabled, window)
            Dim caption As Object = control.QueryProperty(ADXRibbonControlPropertyType.Caption, window)
            Console.WriteLine("  [" & If(enabled IsNot Nothing AndAlso CBool(enabled), "x", " ") & "] " & CStr(caption))
        Next
    End Sub

End Module
