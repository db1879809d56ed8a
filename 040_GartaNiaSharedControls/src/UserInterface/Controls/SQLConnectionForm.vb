' Dialog that hosts a SQL Server connection control and exchanges a connection string through its
' ConnectionString property. The caller sets the property before showing the form, Load pushes it
' into the control, and OK reads the edited string back before closing with DialogResult.OK.
Namespace UserInterface.Controls
Public Class SQLConnectionForm
    Private WithEvents ConnectionUIControl As Microsoft.Data.ConnectionUI.SqlConnectionUIControl
    Private ConnectionProperties As Microsoft.Data.ConnectionUI.SqlFileConnectionProperties
    Public Property ConnectionString As String
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Icon = GartaNia.Client.Common.MyApplication.GetGartaNiaIcon
        ConnectionUIControl = New Microsoft.Data.ConnectionUI.SqlConnectionUIControl
        ConnectionProperties = New Microsoft.Data.ConnectionUI.SqlFileConnectionProperties
        ConnectionProperties.Item("User Instance") = False
        ConnectionUIControl.Initialize(ConnectionProperties)
        ConnectionUIControl.LoadProperties()
        ' The control spans both columns of the table's first row.
        MainTableLayoutPanel.Controls.Add(ConnectionUIControl, 0, 0)
        MainTableLayoutPanel.SetColumnSpan(ConnectionUIControl, 2)

        OKButtonX.Text = GartaNia.Fundamentals.Label.GetLabel("@scan_ok")
        CancelButtonX.Text = GartaNia.Fundamentals.Label.GetLabel("@scan_cancel")
    End Sub

    Private Sub CancelButtonX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButtonX.Click
        ' Cancel leaves ConnectionString as the caller set it.
        DialogResult = Windows.Forms.DialogResult.Cancel
        Close()
    End Sub

    Private Sub OKButtonX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButtonX.Click
        ' The result comes from the properties' builder, so it reflects what the user edited in
        ' the control rather than the value passed in.
        ConnectionString = ConnectionProperties.ConnectionStringBuilder.ConnectionString
        DialogResult = Windows.Forms.DialogResult.OK
        Close()
    End Sub

    Private Sub SQLConnectionForm_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        ' Any exception, such as one from a string the builder rejects, is caught so the form
        ' still opens.
        Try
            ConnectionProperties.ConnectionStringBuilder.ConnectionString = ConnectionString
            ConnectionUIControl.Initialize(ConnectionProperties)
            ConnectionUIControl.LoadProperties()
        Catch ex As Exception
        End Try
    End Sub

End Class
End Namespace
