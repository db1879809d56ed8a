' Carries the arguments for starting a wizard and hands them, through the OnStartWizard event, to
' whatever handler is subscribed; StartThread raises the event and GetResult then returns the
' value the handler wrote.
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Enums
Imports Microsoft.Office.Interop


Public Class StartWizard
    Private _EmailMessages As New GartaNiaObjectList(Of OutlookMail)
    Private _WindowState As Outlook.OlWindowState
    Private _IsCancelEmptyAddress As Boolean
    Private _Result As Boolean
    Private _IsSend As Boolean
    Private _IsOpenedEmail As Boolean

    ''' <summary>
    ''' result is ByRef, so a handler writes the outcome straight into the _Result field.
    ''' </summary>
    Public Delegate Sub OnStartWizardEventHandler(emailMessage As GartaNiaObjectList(Of OutlookMail), windowState As Outlook.OlWindowState, isCancelEmptyAddress As Boolean, ByRef result As Boolean, isSend As Boolean, isOpenedEmail As Boolean)

    Public Event OnStartWizard As OnStartWizardEventHandler

    <STAThread>
    Public Function GetResult() As Boolean
        Return _Result
    End Function

    Public Sub New(emailMessages As GartaNiaObjectList(Of OutlookMail), windowState As Outlook.OlWindowState, isCancelEmptyAddress As Boolean, isSend As Boolean, isOpenedEmail As Boolean)
        _EmailMessages = emailMessages
        _WindowState = windowState
        _IsCancelEmptyAddress = isCancelEmptyAddress
        _IsSend = isSend
        _IsOpenedEmail = isOpenedEmail
    End Sub

    ''' <summary>
    ''' With no subscriber nothing runs and _Result stays False.
    ''' </summary>
    Public Sub StartThread()
        RaiseEvent OnStartWizard(_EmailMessages, _WindowState, _IsCancelEmptyAddress, _Result, _IsSend, _IsOpenedEmail)
    End Sub
End Class
