' Error dialog shown with an exception message that reports the server did not reply. It offers
' Retry, or an exit of the whole studio, and can expand to show the message in a details box.
' Captions come from localized labels once those are loaded, and from fixed English text
' otherwise. ShowDetails and HideDetails keep the form height in step with the details box, which
' is collapsed after load. Retry hides the form with a Retry result for the caller.
Imports GartaNia.Client.Common

Namespace UserInterface.SystemForms
Public Class LocateServer

    ''' <summary>
    '''  Constructor
    ''' </summary>
    Private Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

        ' GartaNia Icon 
        Me.Icon = MyApplication.GetGartaNiaIcon
    End Sub


    ''' <summary>
    ''' Constructor
    ''' </summary>
    Public Sub New(ByVal ex As System.SystemException)
        ' Runs the private constructor first, so the designer controls and icon exist before the
        ' message is written. A Nothing exception leaves the box with its designer text.
        MyClass.New()
        If ex IsNot Nothing Then
            ExceptionTextBox.Text = ex.Message
        End If


    End Sub

    ''' <summary>
    ''' Construktor
    ''' </summary>
    Public Sub New(ByVal ex As Exception)
        ' Same as the SystemException overload, for any other exception type.
        MyClass.New()
        If ex IsNot Nothing Then
            ExceptionTextBox.Text = ex.Message
        End If

    End Sub

    ''' <summary>
    ''' Initialize Form
    ''' </summary>
    Private Sub LocateServer_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Until labels are loaded, label lookups are skipped and the English fallback text below
        ' is used instead.
        If Client.Label.LabelsAreLoaded Then
            Me.Text = Client.Label.GetLabel("@General_GartaNiaServerDidNotReply")
            ErrorLabel.Text = Client.Label.GetLabel("@LocateServer_ServerDidntRespond")
            ' The " >>" suffix is the part ShowDetails and HideDetails swap with "<<", so it must
            ' stay in the caption.
            DetailsButton.Text = Client.Label.GetLabel("@General_Details") & " >>"

            RetryButton.Text = Client.Label.GetLabel("@General_Retry")
            DoCancelButton.Text = Client.Label.GetLabel("@Workflow_ExitStudio")
            ExceptionGroupBox.Text = Client.Label.GetLabel("@General_AdvancedErrorMessage")
        Else

            Me.Text = "GartaNia Workflow Studio cannot reach the server"
            ErrorLabel.Text = "GartaNia Workflow Studio cannot reach your company's GartaNia server due to network problems. Typical causes: " & vbCrLf _
                             & "•" & vbTab & "You're not connected to WiFi or network cable anymore " & vbCrLf _
                             & "•" & vbTab & "You've lost the VPN connection to your company " & vbCrLf _
                             & "•" & vbTab & "Internet provider problems " & vbCrLf _
                             & "•" & vbTab & "Other network related connection problems   " & vbCrLf _
                             & "Correct the problem and 'Retry'. Contact your company's IT or network administrator if the problem persists"
            DetailsButton.Text = "Details >>"
            RetryButton.Text = "Retry"
            DoCancelButton.Text = "Exit Studio"
            ExceptionGroupBox.Text = "Advanced error message"
        End If

        ' Collapses the details box and shrinks the form by the box's designer height, so the form
        ' opens without the exception area.
        HideDetails()

    End Sub

    Private Sub DetailsButton_Click(sender As Object, e As EventArgs) Handles DetailsButton.Click
        ' Visible is the toggle state, so each click flips between the two layouts.
        If ExceptionGroupBox.Visible Then
            HideDetails()
        Else
            ShowDetails()
        End If
    End Sub

    Private Sub ShowDetails()
        DetailsButton.Text = DetailsButton.Text.Replace(">>", "<<")
        ExceptionGroupBox.Visible = True
        ' Example: a collapsed form 300 high grows to 433, and HideDetails later subtracts the
        ' same 133 to return to 300.
        ExceptionGroupBox.Height = 133
        Me.Height = Me.Height + ExceptionGroupBox.Height
    End Sub

    Private Sub HideDetails()
        DetailsButton.Text = DetailsButton.Text.Replace("<<", ">>")
        ExceptionGroupBox.Visible = False
        ' The height is subtracted before the box is zeroed, so a second HideDetails call
        ' subtracts 0 and leaves the form unchanged.
        Me.Height = Me.Height - ExceptionGroupBox.Height
        ExceptionGroupBox.Height = 0
    End Sub


    ''' <summary>
    ''' Hide does not dispose the form, so the same instance can be shown again after the retry.
    ''' </summary>
    Private Sub RetryButton_Click(sender As Object, e As EventArgs) Handles RetryButton.Click
        DialogResult = Windows.Forms.DialogResult.Retry
        Me.Hide()
    End Sub

    Private Sub DoCancelButton_Click(sender As Object, e As EventArgs) Handles DoCancelButton.Click
        End
        DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub


    Private Sub OfflineButton_Click(sender As Object, e As EventArgs)
        DialogResult = Windows.Forms.DialogResult.Ignore
        Me.Hide()
    End Sub


End Class
End Namespace
