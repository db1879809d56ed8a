' Handles the add-in's buttons that show information about the current Outlook item, save Outlook
' items or Office documents to the server, and update the ribbon when an inspector opens. Most
' click handlers check the server and the user first. When there is no connection, some set
' ForceConnection and start two STA threads: one runs AuthenticationAsync and the other does the
' work, so the handler returns at once. SaveFromOfficeApplicationAsync waits for the connection by
' polling, then saves through the Outlook or the other-Office path. Outlook COM objects picked up
' along the way are released in Finally blocks. _IsWindowStateChangePossible is cleared whenever
' the active window state cannot be read.
#Region "Imports"

Imports System.Configuration
Imports System.Runtime.InteropServices
Imports System.ServiceModel
Imports System.Threading
Imports System.Web.Services.Protocols
Imports GartaNia.Client.Common
Imports GartaNia.Client.Helpers
Imports GartaNia.Fundamentals.Common.Language
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.CustomEventArgs
Imports GartaNia.Fundamentals.Model.Providers.WebService
Imports GartaNia.Fundamentals.Common.Extensions
Imports GartaNia.Client.OutlookComAddIn.SearchResultWindowService
Imports GartaNia.Fundamentals.Model.Searching
Imports GartaNia.Fundamentals.Model.Log
Imports GartaNia.Client.App
Imports System.Runtime.Serialization.Formatters.Binary
Imports GartaNia.Client.Helpers.Email
Imports Microsoft.Office.Interop.Outlook
Imports GartaNia.Fundamentals.Common
Imports System.Runtime.InteropServices.Marshal
Imports Microsoft.Office.Interop.Word
Imports Application = System.Windows.Forms.Application
Imports Exception = System.Exception
Imports System.Diagnostics
Imports GartaNia.Client.OutlookComAddIn.SearchProviderService
Imports GartaNia.Fundamentals.Common.Extensions.Email
Imports GartaNia.Fundamentals.Common.Extensions.String
Imports GartaNia.Fundamentals.Common.Extensions.Files
Imports Microsoft.Office.Interop
Imports AddinExpress.MSO

#End Region


Partial Public Class Engine

#Region "Properties and Variables"


#End Region

#Region "Common"

  ''' <summary>
  ''' Finds the mail to describe and passes its EmailKey to _AddinModule.ShowEmailInformation. With
  ''' actionFromInspector True the key comes from the active inspector's current item; otherwise it
  ''' comes from the first selected explorer item, if OutlookMail.IsTypeOfItemValid accepts it. If
  ''' neither gives a mail, emailKey stays Nothing and is still passed on. Nothing runs unless the
  ''' host is Outlook, Provider is set and UserPresentInGartaNia is True. It may run on an STA
  ''' thread started by EmailInformationButton_Click.
  ''' </summary>
  Private Sub ShowEmailInformation_Intern(ByVal hostType As ADXOfficeHostApp, ByVal actionFromInspector As Boolean)

    ' All COM references are declared before the Try, so the outer Finally can release whichever
    ' ones were obtained before a failure or early exit.
    Dim activeExplorer As Explorer = Nothing
    Dim currentSelection As Outlook.Selection = Nothing
    Dim selectedItem As Object = Nothing
    Dim simpleMail As SimpleOutlookMail = Nothing
    Dim inspectorMail As OutlookMail = Nothing
    Dim emailKey As GartaNiaObjectList(Of String) = Nothing
    Dim activeInspector As Inspector = Nothing
    Dim openInspectors As Inspectors = Nothing

    If hostType = ADXOfficeHostApp.ohaOutlook AndAlso Provider IsNot Nothing AndAlso UserPresentInGartaNia Then

      Try

        Track("EmailInformationButton_Click.8")
        activeExplorer = OutlookApp.ActiveExplorer

        ' Without an active explorer there is no selection to read, so nothing is shown. Exit Sub
        ' inside the Try still runs the Finally, which releases activeExplorer.
        If activeExplorer Is Nothing OrElse activeExplorer.Class <> OlObjectClass.olExplorer Then
          Exit Sub
        End If

        Try

          Try

            Try

              currentSelection = activeExplorer.Selection

            Catch selectionEx As Exception

              ' A failing Selection read is logged and ends the method. The enclosing Finally
              ' blocks still dispose the mail wrappers and release the COM objects.
              If Provider IsNot Nothing Then
                GartaNia.Fundamentals.Model.Log.LogException.LogFromOutlook(Provider, selectionEx.ToString, True)
              End If
              Exit Sub

            End Try

            If actionFromInspector Then

              Try

                openInspectors = OutlookApp.Inspectors

                ' Counting inspectors first avoids reading ActiveInspector when no inspector is
                ' open. Any error in this block is swallowed and leaves inspectorMail Nothing.
                If openInspectors.Count > 0 Then
                  activeInspector = OutlookApp.ActiveInspector
                  inspectorMail = New OutlookMail(activeInspector.CurrentItem, False)
                End If

              Catch inspectorEx As Exception

              Finally

                ' Each release is guarded on its own, so a failure on one reference does not skip
                ' the other. WaitForPendingFinalizers then blocks until queued finalizers have
                ' run.
                Try
                  If openInspectors IsNot Nothing Then
                    ReleaseComObject(openInspectors)
                  End If
                Catch releaseEx As Exception
                End Try

                Try
                  If activeInspector IsNot Nothing Then
                    ReleaseComObject(activeInspector)
                  End If
                Catch releaseEx As Exception
                End Try

                GC.WaitForPendingFinalizers()

              End Try

            ElseIf currentSelection IsNot Nothing Then

              ' Outlook collections are 1-based, so index 1 is the first selected item and any
              ' further items are ignored. An empty selection shows the unsupported-item prompt
              ' and exits.
              If currentSelection.Count >= 1 Then

                Track("EmailInformationButton_Click.14")
                selectedItem = currentSelection(1)
                Track("EmailInformationButton_Click.15")

                If OutlookMail.IsTypeOfItemValid(selectedItem) Then
                  Track("EmailInformationButton_Click.16")
                  simpleMail = New SimpleOutlookMail(selectedItem)
                End If

              Else

                MyApplication.MsgBox_OldStyle(Label.GetLabel("@General_ItemTypeUnsupportedPrompt"), MsgBoxStyle.Information, "GartaNia")
                Exit Sub

              End If

            End If

            ' When both wrappers exist, the inspector mail takes precedence over the explorer
            ' selection.
            If inspectorMail IsNot Nothing Then
              emailKey = inspectorMail.EmailKey
            ElseIf simpleMail IsNot Nothing Then
              emailKey = simpleMail.EmailKey
            End If

            Try

              _AddinModule.ShowEmailInformation(emailKey)

            Catch showEx As Exception

              ' An EndpointNotFoundException as the inner exception means the server was not
              ' reached, so a localized unresponsive-server message replaces the raw text. Every
              ' failure is logged either way.
              If showEx.InnerException IsNot Nothing AndAlso TypeOf showEx.InnerException Is EndpointNotFoundException Then
                MyApplication.MsgBox_OldStyle(Label.GetLabel("@General_GartaNiaServerUnresponsive"), MsgBoxStyle.Information, "GartaNia")
              Else
                MyApplication.MsgBox_OldStyle(showEx.Message, MsgBoxStyle.Critical, "GartaNia")
              End If

              GartaNia.Fundamentals.Model.Log.LogException.LogFromOutlook(Provider, showEx.ToString, True)

            End Try

          Catch ex As Exception

            If ex.InnerException IsNot Nothing AndAlso TypeOf ex.InnerException Is EndpointNotFoundException Then
              MyApplication.MsgBox_OldStyle(Label.GetLabel("@General_GartaNiaServerUnresponsive"), MsgBoxStyle.Information, "GartaNia")
            Else
              MyApplication.MsgBox_OldStyle(ex.Message, MsgBoxStyle.Critical, "GartaNia")
            End If

            GartaNia.Fundamentals.Model.Log.LogException.LogFromOutlook(Provider, ex.ToString, True)

          End Try

        Finally

          ' The mail wrappers are disposed here, before the outer Finally releases the COM item,
          ' selection and explorer they were built from.
          If simpleMail IsNot Nothing Then
            simpleMail.Dispose()
          End If

          If inspectorMail IsNot Nothing Then
            inspectorMail.Dispose()
          End If

        End Try

      Catch ex As Exception

        ' The logging call is itself guarded, so an error while logging cannot escape the click
        ' path.
        Try
          GartaNia.Fundamentals.Model.Log.LogException.LogFromOutlook(Provider, ex.ToString, True)
        Catch logEx As Exception
        End Try

      Finally

        ' Release runs in reverse order of acquisition: item, then selection, then explorer.
        If selectedItem IsNot Nothing Then
          ReleaseComObject(selectedItem)
        End If

        If currentSelection IsNot Nothing Then
          ReleaseComObject(currentSelection)
          currentSelection = Nothing
        End If

        If activeExplorer IsNot Nothing Then
          ReleaseComObject(activeExplorer)
        End If

      End Try

    End If

  End Sub

  ''' <summary>
  ''' Entry point for the email-information button. When the server or user check fails and no
  ''' connection exists, work is handed to background threads. Otherwise, including when a
  ''' connection is already established, the information is shown on the calling thread.
  ''' </summary>
  Public Sub EmailInformationButton_Click(ByVal actionFromInspector As Boolean)

    Dim hostType As ADXOfficeHostApp = _AddinModule.HostApplicationType

    If hostType = ADXOfficeHostApp.ohaOutlook Then

      Try

        ' This read only probes the active window. If it throws, _IsWindowStateChangePossible is
        ' cleared for later save code.
        Dim currentWindowState As OlWindowState = OutlookApp.ActiveWindow.WindowState

      Catch ex As Exception

        _IsWindowStateChangePossible = False

      End Try

    End If

    ' The server check uses Async mode here, while SaveInGartaNiaInspector_Click and
    ' SaveAsPDFRibbonButton_OnClick use Sync.
    If Not CheckServerState(ConnectionCheckMode.Async) OrElse Not CheckUserPresentInGartaNia() Then

      If Not ConnectionEstablished Then

        ForceConnection = True

        ' The connection and the display run on separate STA threads so the click handler returns at
        ' once. Windows Forms and COM calls on those threads need a single-threaded apartment.
        Dim t1 As New Thread(New ThreadStart(Sub()
                                               AuthenticationAsync(False)
                                             End Sub))
        t1.SetApartmentState(ApartmentState.STA)
        t1.Start()

        Dim t2 As New Thread(New ThreadStart(Sub()
                                               ' t2 does not wait for t1, so
                                               ' ShowEmailInformation_Intern can run before
                                               ' authentication finishes. Its own
                                               ' UserPresentInGartaNia test then decides whether
                                               ' anything is shown.
                                               ShowEmailInformation_Intern(hostType, actionFromInspector)
                                             End Sub))
        t2.SetApartmentState(ApartmentState.STA)
        t2.Start()

        Exit Sub

      End If

    End If

    ShowEmailInformation_Intern(hostType, actionFromInspector)

  End Sub

#End Region

#Region "Inspector activating, deactivating..."

  ''' <summary>
  ''' Updates the ribbon when an inspector is activated. With a bad configuration the GartaNia tab
  ''' is hidden. For a supported item the save buttons are shown and enabled, and SaveAndSendRead
  ''' stays enabled only while OutlookMail.IsSent reports the item as not sent.
  ''' </summary>
  Public Sub adxOutlookEvents_InspectorActivate(sender As Object, inspector As Object, folderName As String)

    If Not GartaNiaConfigurationOk Then
      Try
        _AddinModule.GartaNiaAdxRibbonTab.Visible = False
      Catch ex As Exception
        ' avoid exception in mail inspector when there is a problem with gartania.exe.config. That would look strange.
      End Try
      Exit Sub
    End If

    Dim oInspector As Inspector
    Dim item As Object

    Try

      oInspector = TryCast(inspector, Inspector)

      item = oInspector.CurrentItem

      ' Items rejected by IsTypeOfItemValid leave the ribbon buttons unchanged.
      If oInspector Is Nothing OrElse Not OutlookMail.IsTypeOfItemValid(item) Then
        Exit Sub
      End If

      Dim mo As OutlookMail

      Try

        _AddinModule.SaveAndSendAdxRibbonButton.Visible = True
        _AddinModule.SaveAndSendReadAdxRibbonButton.Visible = True

        ' Only appointment items are wrapped in OutlookMail here, to test IsEmpty. An empty
        ' appointment disables the buttons through AddinModule_ChangeButtonsState(False).
        If TypeOf item Is AppointmentItem Then
          mo = New OutlookMail(item, False)
        End If

        If Not mo Is Nothing AndAlso mo.IsEmpty Then

          AddinModule_ChangeButtonsState(False)

        Else

          AddinModule_ChangeButtonsState(True)

          ' For example, opening an item that IsSent reports as unsent enables SaveAndSendRead,
          ' while a sent item disables it.
          If Not OutlookMail.IsSent(item) Then

            _AddinModule.SaveAndSendReadAdxRibbonButton.Enabled = True

          Else

            _AddinModule.SaveAndSendReadAdxRibbonButton.Enabled = False

          End If

        End If

      Catch ex As Exception

      Finally

        If Not mo Is Nothing Then
          mo.Dispose()
        End If

      End Try

    Finally

      ' The item and the inspector are released in separate guarded blocks in the outer Finally.
      ' This happens on every exit path, including the early Exit Sub for unsupported items.
      Try

        If item IsNot Nothing Then
          ReleaseComObject(item)
        End If

      Catch ex As Exception

      End Try

      Try

        If oInspector IsNot Nothing Then
          ReleaseComObject(oInspector)
        End If

      Catch ex As Exception

      End Try

      GC.WaitForPendingFinalizers()

    End Try

  End Sub

#End Region

#Region "Save items in dialog box"

  ''' <summary>
  ''' Calls StartWizard and returns its Boolean through the ByRef result. An exception is shown as
  ''' its full text and leaves result unchanged.
  ''' </summary>
  <STAThread()> _
  Public Sub StartWizardEv(ByVal emailMessage As GartaNiaObjectList(Of OutlookMail), ByVal windowState As OlWindowState, ByVal isCancelEmptyAddress As Boolean, ByRef result As Boolean, ByVal isSend As Boolean, ByVal isOpenedEmail As Boolean)

    Try

      result = StartWizard(emailMessage, windowState, isCancelEmptyAddress, isSend, isOpenedEmail)

    Catch ex As Exception
      MyApplication.MsgBox_OldStyle(ex.ToString, MsgBoxStyle.OkOnly, Nothing)
    End Try

  End Sub

#End Region

#Region "Save From Inspector Window"

  ''' <summary>
  ''' Saves from the inspector button after a synchronous server and user check. If either check
  ''' fails, nothing happens and no authentication threads are started. Non-Outlook hosts save the
  ''' active document; in Outlook only a supported item in the active inspector is saved.
  ''' </summary>
  <STAThread()> _
  Public Sub SaveInGartaNiaInspector_Click(ByVal sender As Object)

    If CheckServerState(ConnectionCheckMode.Sync) AndAlso CheckUserPresentInGartaNia() Then

      Dim hostType As ADXOfficeHostApp = _AddinModule.HostApplicationType

      ' For WORD, EXCEL and POWERPOINT:
      If Not hostType = ADXOfficeHostApp.ohaOutlook Then

        SaveFromOfficeApplication(hostType)
        Exit Sub

      End If

      Dim activeInspector As Inspector

      ' For Outlook:
      Try

        activeInspector = CType(OutlookApp.ActiveInspector, Inspector)

        If Not activeInspector Is Nothing AndAlso OutlookMail.IsTypeOfItemValid(activeInspector.CurrentItem) Then

          ' The flag is set True first and cleared only if the window state cannot be read, so it
          ' reflects this click rather than an earlier one.
          _IsWindowStateChangePossible = True
          Dim currentWindowState As OlWindowState = Nothing

          Try
            currentWindowState = OutlookApp.ActiveWindow.WindowState
          Catch ex As Exception
            _IsWindowStateChangePossible = False
          End Try

          ' The arguments follow the order used in SaveFromOfficeApplicationAsync: opened email
          ' True, send False, cancel on empty address True, separate thread True. The ribbon save
          ' path passes False for the last one.
          SaveFromOutlook(currentWindowState, True, False, True, True)

        End If
      Finally

        If Not activeInspector Is Nothing Then
          ReleaseComObject(activeInspector)
        End If

      End Try

    End If

  End Sub

#End Region

#Region "Bring Application to front"

  ''' <summary>
  ''' Returns whether editing a cell in a Microsoft Excel window.
  ''' </summary>
  Private Function IsEditingExcelCell(ByVal excelApp As Excel._Application) As Boolean
    If Not excelApp.Interactive Then
      Return Nothing ' If not interactive then there is no cell editing session.
    End If
    ' On success Interactive is set back to True at once, so the probe leaves Excel's state as it
    ' was. For a non-Boolean-aware caller, note that Nothing above converts to False.
    Try
      excelApp.Interactive = False ' Try to set interactive to false.
      excelApp.Interactive = True
    Catch ex As Exception
      ' If this gets an error then a cell is being edited.
      Return True
    End Try
    ' If setting interactive to false succeeds then a cell is not being edited.
    Return False
  End Function


  ''' <summary>
  ''' Attempts to exit cell editing mode in a Microsoft Excel window if a cell is being edited.
  ''' </summary>
  Private Sub Excel_ExitEditMode(ByVal excelApp As Excel._Application)
    ' SendKeys targets the foreground window, so Excel is brought forward and its window activated
    ' before Enter is sent. Flush first processes queued messages. activeCell is captured before
    ' Enter so the selection can be put back.
    If IsEditingExcelCell(excelApp) Then
      Dim activeCell As Excel.Range = excelApp.ActiveCell
      ExcellBringToFront(excelApp)
      excelApp.ActiveWindow.Activate()
      System.Windows.Forms.SendKeys.Flush()
      System.Windows.Forms.SendKeys.SendWait("{ENTER}") ' Send the enter key to exit edit mode.
      activeCell.Select() ' Re-select active cell back onto the proper cell in case enter moved the selection.
    End If
  End Sub

  ''' <summary>
  '''  Brings an Excel window to the foreground.
  ''' </summary>
  Private Sub ExcellBringToFront(ByVal excelApp As Excel._Application)
    ' Hwnd is read late-bound through the Object conversion and handed to SetForegroundWindow.
    SetForegroundWindow(CObj(excelApp).Hwnd)
  End Sub

#End Region

#Region "Error handling"

  Public Sub ErrorAdxCommandBarButton_Click(sender As Object)

    If Not [Error] Is Nothing Then

      If Not String.IsNullOrEmpty(GartaNiaUrl) _
        AndAlso [Error].ToString.Contains(GartaNiaUrl.Replace("http://", "")) _
        AndAlso [Error].ToString.Contains("resolve") Then

        MyApplication.MsgBox_OldStyle(String.Format("The server '{0}' is not available. Please correct the problem, establish a connection to the server and restart Outlook.", GartaNiaUrl), MsgBoxStyle.Critical, "GartaNia")

      Else

        MyApplication.MsgBox_OldStyle([Error].ToString, MsgBoxStyle.Information, "GartaNia")

      End If

    End If

  End Sub

#End Region

#Region "Save From Office Application"

  ''' <summary>
  ''' Runs on a worker thread. It shows the progress form when ForceConnection is set, waits for the
  ''' connection, closes the progress, and then saves through the Outlook or other-Office path.
  ''' </summary>
  Private Sub SaveFromOfficeApplicationAsync(ByVal hostType As ADXOfficeHostApp, ByVal windowState As OlWindowState, ByVal isOpenedEmail As Boolean, ByVal isSend As Boolean, ByVal isCancelEmptyAddress As Boolean, ByVal separateThread As Boolean)

    If ForceConnection Then
      ' Display the progress forms and waits for the process to be not running anymore.
      RunningProcess.StartProgress(False)
    End If

    ' The loop has no time limit; it ends only when ConnectionEstablished becomes True or the user
    ' cancels authentication. For example, a 3-second authentication means about 15 polls of 200
    ' ms.
    Do While Not ConnectionEstablished

      ' When the user click on "create account", the authentication form is closed but the connection is not established
      ' because user must configure his account with webservice...
      ' So call connection (or connection form) must be done asynchronously.

      If AuthenticationCanceledByUser Then
        RunningProcess.EndIfProgressRunning()
        Exit Sub
      End If

      System.Threading.Thread.Sleep(200)
    Loop

    ' Stop the progress: Form will be closed
    RunningProcess.EndIfProgressRunning()

    If hostType = ADXOfficeHostApp.ohaOutlook Then

      _IsWindowStateChangePossible = True

      Try

        ' The window state is read again so the state after the wait is used. If the read fails,
        ' the passed-in value is kept and window state changes are disabled.
        windowState = OutlookApp.ActiveWindow.WindowState

      Catch ex As Exception

        _IsWindowStateChangePossible = False

      End Try

      SaveFromOutlook(windowState, isOpenedEmail, isSend, isCancelEmptyAddress, separateThread)

    Else

      SaveFromOfficeApplication(hostType)

    End If

  End Sub

  ''' <summary>
  ''' Ribbon save button. The windowState read here is captured by the worker lambda and is used
  ''' only if the re-read after connecting fails.
  ''' </summary>
  Public Sub SaveAdxRibbonButton_OnClick(sender As Object, control As AddinExpress.MSO.IRibbonControl, pressed As Boolean)

    Dim hostType As ADXOfficeHostApp = _AddinModule.HostApplicationType

    Dim windowState As OlWindowState = Nothing

    If hostType = ADXOfficeHostApp.ohaOutlook Then

      Try

        windowState = OutlookApp.ActiveWindow.WindowState

      Catch ex As Exception

        _IsWindowStateChangePossible = False

      End Try

    End If

    If Not CheckServerState(ConnectionCheckMode.Async) OrElse Not CheckUserPresentInGartaNia() Then

      If Not ConnectionEstablished Then

        ForceConnection = True

        ' The first thread runs the wait-then-save sequence and the second thread starts the
        ' connection, as EmailInformationButton_Click does.
        Dim t1 As New Thread(New ThreadStart(Sub()
                                               ' Arguments: opened email True, send False, cancel
                                               ' on empty address True, separateThread False.
                                               SaveFromOfficeApplicationAsync(hostType, windowState, True, False, True, False)
                                             End Sub))
        t1.SetApartmentState(ApartmentState.STA)
        t1.Start()

        ' t1 is started first so its progress form and polling loop are in place; it then waits on
        ' ConnectionEstablished rather than on t2 itself.
        Dim t2 As New Thread(New ThreadStart(Sub()
                                               AuthenticationAsync(False)
                                             End Sub))
        t2.SetApartmentState(ApartmentState.STA)
        t2.Start()

        Exit Sub

      End If

    End If

    If hostType = ADXOfficeHostApp.ohaOutlook Then

      ' On the connected path the flag is reset to True and the window state re-read, as
      ' SaveFromOfficeApplicationAsync does after its wait.
      _IsWindowStateChangePossible = True

      Try

        windowState = OutlookApp.ActiveWindow.WindowState

      Catch ex As Exception

        _IsWindowStateChangePossible = False

      End Try

      SaveFromOutlook(windowState, True, False, True, False)

    Else

      SaveFromOfficeApplication(hostType)

    End If

  End Sub

  Public Sub SaveAsPDFRibbonButton_OnClick(documentId As Int32, sender As Object, control As AddinExpress.MSO.IRibbonControl, pressed As Boolean)

    ' The PDF save needs a synchronous server and user check. On failure nothing happens and no
    ' connection is attempted; documentId goes straight to SaveAsPDF.
    If CheckServerState(ConnectionCheckMode.Sync) AndAlso CheckUserPresentInGartaNia() Then
      Dim hostType As ADXOfficeHostApp = _AddinModule.HostApplicationType
      SaveAsPDF(hostType, documentId)
    End If

  End Sub

#End Region

End Class
