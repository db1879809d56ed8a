' Shows why the configured server could not be reached and lets the user retry, work offline or
' exit. Each constructor fills the details text box from an exception, and Load sets the captions,
' collapses both optional panels and writes the configured server into the first list row. Each
' Show/Hide pair grows or shrinks the form by its panel's height, so the toggles depend on each
' other's bookkeeping. Retry and Offline set a DialogResult of Retry or Ignore and hide the form,
' so its owner can read which one was chosen.
Namespace UserInterface.SystemForms
Public Class LocateServer

#Region "Private constructor"

    Private Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.Icon = GartaNia.Client.Common.MyApplication.GetGartaNiaIcon
    End Sub

#End Region

#Region "Custom constructors"

    ''' <summary>
    ''' Matches on ToString rather than on the exception type, because ToString includes the type
    ''' name, the message and any inner exceptions, so an authentication failure wrapped in a
    ''' SystemException is still recognised; a Nothing argument leaves the text box as designed.
    ''' </summary>
    Public Sub New(ByVal ex As SystemException)
        Me.New() ' Call the parameter less constructor

        If ex IsNot Nothing Then
            If ex.ToString.Contains("The user is not authenticated") OrElse _
               ex.ToString.Contains("UserNotFoundException") Then
                'This exception could be thrown as a SystemException
                If Label.LabelsAreLoaded Then
                    ' The label is used only when labels are loaded; otherwise the English text
                    ' below is the fallback.
                    ExceptionTextBox.Text = Label.GetLabel("@General_UserNotAuthenticatedOnServer") '"The user is not authenticated on server"
                Else
                    ExceptionTextBox.Text = "The user is not authenticated on server"
                End If
            Else
                ' Any other system exception shows only its Message, without the stack trace.
                ExceptionTextBox.Text = ex.Message
            End If
        End If
    End Sub

    ''' <summary>
    ''' Serves exceptions that are not SystemExceptions, so no authentication check is made here.
    ''' </summary>
    Public Sub New(ByVal ex As Exception)
        Me.New() ' Call the parameter less constructor

        'Fill the extra components with custum info
        If ex IsNot Nothing Then ExceptionTextBox.Text = ex.Message
    End Sub


#End Region

#Region "Form events"

    Private Sub LocateServer_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Set the text box for the selected server to show the currently configured server 
        ' (which hasn't been answering correctly)
        If Label.LabelsAreLoaded Then
            Me.Text = Label.GetLabel("@General_GartaNiaServerDidNotReply")
            ErrorLabel.Text = Label.GetLabel("@LocateServer_ServerDidntRespond")
            ServerGroupBox.Text = Label.GetLabel("@General_GartaNiaServers") '"GartaNia servers"
            ' The trailing " >>" is appended to the label so that the show and hide routines can
            ' swap it for " <<" whatever the language.
            MoreButton.Text = Label.GetLabel("@General_ChooseServer") + " >>" '"Choose server >>"
            DetailsButton.Text = Label.GetLabel("@General_Details") + " >>" '"Details >>"
            RetryButton.Text = Label.GetLabel("@General_Retry") '"Retry"
            DoCancelButton.Text = Label.GetLabel("@LocateServer_CloseDn") '"Exit GartaNia"
            OfflineButton.Text = Label.GetLabel("@Offline_Offline") '"Offline"
            ColumnHeader2.Text = Label.GetLabel("@General_Name") '"Name"
            ColumnHeader3.Text = Label.GetLabel("@General_Url") '"Url"
            ColumnHeader4.Text = Label.GetLabel("@General_Description") '"Description"
            ExceptionGroupBox.Text = Label.GetLabel("@General_AdvancedErrorMessage") '"Advanced error message"
        Else
            Me.Text = "GartaNia cannot reach the server"
            ErrorLabel.Text = "GartaNia cannot reach your company's GartaNia server due to network problems. Typical causes: " + vbCrLf + "•" + vbTab + "You're not connected to WiFi or network cable anymore " + vbCrLf + "•" + vbTab + "You've lost the VPN connection to your company " + vbCrLf + "•" + vbTab + "Internet provider problems " + vbCrLf + "•" + vbTab + "Other network related connection problems   " + vbCrLf + "Correct the problem and 'Retry'. Contact your company's IT or network administrator if the problem persists"
            ServerGroupBox.Text = "GartaNia Servers"
            MoreButton.Text = "Choose server >>"
            DetailsButton.Text = "Details >>"
            RetryButton.Text = "Retry"
            DoCancelButton.Text = "Exit GartaNia"
            OfflineButton.Text = "Offline"
            ColumnHeader2.Text = "Name"
            ColumnHeader3.Text = "Url"
            ColumnHeader4.Text = "Description"
            ExceptionGroupBox.Text = "Advanced error message"
        End If


        OfflineButton.Enabled = True ' make sure everyone can start offline now...

        ' Both panels start with their designer heights, so hiding them here removes that space
        ' from the form; after this both heights are 0 and only the toggles change them.
        HideServers()
        HideDetails()
        ' Assumes the list has at least one row with at least three subitems, otherwise this
        ' throws.
        ListView1.Items(0).Selected = True
        ListView1.Items(0).SubItems(2).Text = My.Settings.GartaNiaServer
    End Sub
#End Region

#Region "Button events"

#Region "More and less servers"
    Private Sub MoreButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoreButton.Click
        If ServerGroupBox.Visible = True Then
            HideServers()
        Else
            ShowServers()
        End If
    End Sub

    Private Sub ShowServers()
        ' Swapping the arrows keeps the localised caption intact while showing the toggle's
        ' direction.
        MoreButton.Text = MoreButton.Text.Replace(">>", "<<")
        ServerGroupBox.Visible = True
        ' For example, a 300-pixel form grows to 478 when the list is shown.
        ServerGroupBox.Height = 178
        ' Adds the server group box height to the current form height, so the form grows by 178.
        Me.Height = Me.Height + ServerGroupBox.Height
    End Sub

    Private Sub HideServers()
        MoreButton.Text = MoreButton.Text.Replace("<<", ">>")
        ServerGroupBox.Visible = False
        ' The form must shrink before the box height is zeroed: 478 minus 178 gives 300, while
        ' zeroing first would subtract 0 and leave the form tall.
        Me.Height = Me.Height - ServerGroupBox.Height
        ServerGroupBox.Height = 0
    End Sub
#End Region

#Region "More and less Details"
    Private Sub DetailsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DetailsButton.Click
        If ExceptionGroupBox.Visible = True Then
            HideDetails()
        Else
            ShowDetails()
        End If
    End Sub

    Private Sub ShowDetails()
        DetailsButton.Text = DetailsButton.Text.Replace(">>", "<<")
        ExceptionGroupBox.Visible = True
        ' Same scheme as the server list, with 133 pixels for the error details.
        ExceptionGroupBox.Height = 133
        Me.Height = Me.Height + ExceptionGroupBox.Height
    End Sub

    Private Sub HideDetails()
        DetailsButton.Text = DetailsButton.Text.Replace("<<", ">>")
        ExceptionGroupBox.Visible = False
        ' Same order as HideServers: subtract the height first, then zero it.
        Me.Height = Me.Height - ExceptionGroupBox.Height
        ExceptionGroupBox.Height = 0
    End Sub
#End Region


    'Try again
    Private Sub RetryButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RetryButton.Click
        ' Setting DialogResult on a modal form ends ShowDialog with Retry, so the owner can try
        ' the connection again.
        Me.DialogResult = Windows.Forms.DialogResult.Retry
        Me.Hide()
    End Sub

    'Simply quit application
    Private Sub DoCancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DoCancelButton.Click
        End
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    'Work offline
    Private Sub OfflineButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OfflineButton.Click
        ' Ignore is the result that stands for working offline.
        Me.DialogResult = Windows.Forms.DialogResult.Ignore
        Me.Hide()
    End Sub

#End Region

    Private Sub LocateServer_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Clears TopMost once the form is first shown, so it no longer stays above other windows.
        Me.TopMost = False
    End Sub
End Class
End Namespace
